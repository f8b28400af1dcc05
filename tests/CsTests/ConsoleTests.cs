/*
 * Runs the numbered example parts through Programs.Start with the given standard input and checks
 * their combined output and exit codes.
 */
using System.IO;
using Xunit;

public class ConsoleTests
{
    [Fact]
    public void Calculator001PrintsTheFourOperations()
    {
        // Inputs 7 and 2 give sum 9, difference 5, product 14 and quotient 3.5.
        Assert.Contains("Enter num1\nEnter num2\n9\n5\n14\n3.5\n", Programs.Start("7\n2\n", "001"));
    }

    [Fact]
    public void Calculator001DividesByZeroWithoutThrowing()
    {
        int exitCode;
        // Inputs 1 and 0 give 1, 1, 0 and then Infinity, so the quotient is floating-point
        // division and the run still exits with 0.
        Assert.EndsWith("\n1\n1\n0\nInfinity\n", Programs.Start("1\n0\n", out exitCode, "001"));
        Assert.Equal(0, exitCode);
    }

    [Fact]
    public void Calculator001EndsInFormatExceptionOnText()
    {
        int exitCode;
        Assert.Contains("System.FormatException", Programs.Start("seven\n2\n", out exitCode, "001"));
        Assert.NotEqual(0, exitCode);
    }

    [Fact]
    public void RichTextBox002PrintsAndWritesHello()
    {
        string written = Path.Combine(Programs.Out("002"), "Desktop", "test.txt");
        // Deleting first means the later read passes only if this run wrote the file; File.Delete
        // does not throw when the file is absent.
        File.Delete(written);
        string output = Programs.Start("", "002");
        Assert.True(output.Contains("Hello World of Winforms"), output);
        Assert.Equal("Hello World of Winforms", File.ReadAllText(written));
    }

    [Fact]
    public void Quadratic003PrintsBothRoots()
    {
        // Coefficients 1, -3 and 2 give discriminant 1 and roots 2 and 1.
        Assert.Contains("The answers to x are 2 and 1", Programs.Start("1\n-3\n2\n", "003"));
    }

    [Fact]
    public void Quadratic003GivesNaNForANegativeDiscriminant()
    {
        // Coefficients 1, 0 and 1 give discriminant -4, whose square root is NaN.
        Assert.Contains("The answers to x are NaN and NaN", Programs.Start("1\n0\n1\n", "003"));
    }

    [Fact]
    public void XmlNodes016PrintTheNamesTree()
    {
        Assert.Contains("<Names>\n  <Name>\n    <Name id=\"1\">Alex</Name>\n    <Surname id=\"1\">Sample</Surname>\n  </Name>\n"
            + "  <Counter>\n    <Count>1</Count>\n  </Counter>\n</Names>", Programs.Start("", "016"));
    }

    [Fact]
    public void XPath017PrintsTheXmlThenTypeTitleAndUrlOfId2()
    {
        string output = Programs.Start("", "017");
        Assert.Contains("<Title id=\"1\">Console programs</Title>", output);
        Assert.Contains("File Type: Programming pages\nTitle: Reflection.Emit\nURL: emit.html\n", output);
    }

    [Fact]
    public void XmlTree018PrintsTheRootTree()
    {
        Assert.Contains("<Root>\n  <Record>\n    <Value id=\"1\">A Value</Value>\n  </Record>\n"
            + "  <Counter>\n    <Count>1</Count>\n  </Counter>\n</Root>", Programs.Start("", "018"));
    }
}
