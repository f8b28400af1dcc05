/*
 * Builds a small XML tree in memory with LINQ to XML, prints it and then waits for a key press.
 * Each helper either makes a name-only element or attribute with no namespace, or changes the
 * element it is given and returns that same element, so main reassigns each result as it assembles
 * the nested nodes.
 */
using System.Xml.Linq;

class Program
{
    static void Main(string[] args)
    {
        Module1.main();
    }

}

public class Module1
{
    public static XElement makenode(string a)
    {
        XName name;
        XElement node;
        name = XName.Get(a, "");
        node = new XElement(name);
        return node;
    }

    public static XAttribute makeattr(string a, string b)
    {
        XName name;
        XAttribute attr;
        name = XName.Get(a, "");
        attr = new XAttribute(name, b);
        return attr;
    }

    public static XElement addattr(XElement a, XAttribute b)
    {
        // Adding a second attribute with a name the element already has throws.
        a.Add(b);
        return a;
    }
    public static XElement addnode(XElement a, XElement b)
    {
        a.Add(b);
        return a;
    }

    public static XElement setval(XElement a, string b)
    {
        // Setting Value replaces all existing child nodes with a single text node.
        a.Value = b;
        return a;
    }

    public static void main()
    {
        XElement names;
        XElement nameNode;
        XAttribute idAttr;
        XElement firstNameNode;
        XElement lastNameNode;
        XElement counterNode;
        names = makenode("Names");
        nameNode = makenode("Name");
        idAttr = makeattr("id", "1");
        firstNameNode = makenode("Name");
        firstNameNode = addattr(firstNameNode, idAttr);
        firstNameNode = setval(firstNameNode, "Alex");
        lastNameNode = makenode("Surname");
        // idAttr already belongs to firstNameNode, so Add attaches a copy here and both elements
        // end up with id="1".
        lastNameNode = addattr(lastNameNode, idAttr);
        lastNameNode = setval(lastNameNode, "Sample");
        nameNode = addnode(nameNode, firstNameNode);
        nameNode = addnode(nameNode, lastNameNode);
        names = addnode(names, nameNode);
        counterNode = makenode("Counter");
        XElement countNode;
        countNode = makenode("Count");
        countNode = setval(countNode, "1");
        counterNode = addnode(counterNode, countNode);
        names = addnode(names, counterNode);
        string xmlout;
        // ToString indents the output, giving Names holding Name (with Name and Surname) and then
        // Counter holding Count.
        xmlout = names.ToString();
        System.Console.WriteLine(xmlout);
        System.Console.ReadKey();
    }

}
