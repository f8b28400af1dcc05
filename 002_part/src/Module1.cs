/*
 * Round-trips a string through a RichTextBox, prints it, and writes it to test.txt on the desktop.
 */
using System;
using System.Windows.Forms;
using System.IO;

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
		var textbox = new RichTextBox();
		textbox.Text = "Hello World of Winforms";
		string hello = textbox.Text;
		Console.WriteLine(hello);
		File.WriteAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "test.txt"), hello);
		// Keeps the console window open until a key is pressed.
		Console.ReadKey();
	}
}
