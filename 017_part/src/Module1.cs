/*
 * Loads an XML file from a fixed path and prints it whole. XPath queries on the root then print
 * its Type child and the Title and URL elements whose id attribute is 2. It waits for a key before
 * exiting.
 */
using System;
using System.Xml.Linq;
using System.Xml.XPath;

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
        XElement xelement = XElement.Load("D:\\Code\\dylannet\\programming-xml.xml");
        String xmlout = xelement.ToString();
        Console.WriteLine(xmlout);
        // Paths are relative to the root element. No match returns null, so reading Value would
        // throw.
        XElement type = xelement.XPathSelectElement("Type");
        String outType = type.Value;
        outType = "File Type: " + outType;
        Console.WriteLine(outType);
        // Selects the first Title with id 2 under any Page child.
        XElement title2 = xelement.XPathSelectElement("Page/Title[@id=2]");
        String outtitle2 = title2.Value;
        outtitle2 = "Title: " + outtitle2;
        Console.WriteLine(outtitle2);
        XElement url2 = xelement.XPathSelectElement("Page/URL[@id=2]");
        String outurl = url2.Value;
        outurl = "URL: " + outurl;
        Console.WriteLine(outurl);
        Console.ReadKey();
    }
}
