/*
 * Builds a small XML tree with LINQ to XML, prints it to the console and waits for a key press;
 * Main only forwards to Module1.main.
 */
using System;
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
    public static void main()
    {
         XElement Root = new XElement("Root");
         XElement Record = new XElement("Record");
         XElement value = new XElement("Value");
         // The integer 1 is written as the attribute text id="1".
         value.Add(new XAttribute("id", 1));
         value.Value = "A Value";
         Record.Add(value);
         Root.Add(Record);
         XElement Counter = new XElement("Counter");
         XElement count = new XElement("Count");
         count.Value = "1";
         Counter.Add(count);
         Root.Add(Counter);
         // ToString without options indents the output, so each nested element prints on its own
         // line.
         Console.WriteLine(Root.ToString());
         Console.ReadKey();
    }
}
