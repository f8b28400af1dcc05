/*
 * Reads two numbers from the console and prints their sum, difference, product and quotient, one
 * per line, in that order; Main only hands control to Module1.main.
 */
using System;

class Program
{
    static void Main(string[] args)
    {
        Module1.main();
    }

}

public class Module1
{
    public static double add(double a, double b)
    {
        double c = a + b;
        return c;
    }

    public static double subtract(double a, double b)
    {
        double c = a - b;
        return c;
    }

    public static double multiply(double a, double b)
    {
        double c = a * b;
        return c;
    }

    public static double divide(double a, double b)
    {
        // Double division by zero gives infinity, or NaN for 0/0, instead of throwing.
        double c = a / b;
        return c;
    }

    public static void main()
    {
        Console.WriteLine("Enter num1");
        string str1 = Console.ReadLine();
        // Parsing uses the current culture and throws FormatException on text that is not a
        // number.
        double a = Convert.ToDouble(str1);

        Console.WriteLine("Enter num2");
        string str2 = Console.ReadLine();
        double b = Convert.ToDouble(str2);

        double c = add(a, b);
        Console.WriteLine(Convert.ToString(c));

        c = subtract(a, b);
        Console.WriteLine(Convert.ToString(c));

        c = multiply(a, b);
        Console.WriteLine(Convert.ToString(c));

        c = divide(a, b);
        Console.WriteLine(Convert.ToString(c));

        Console.ReadKey();
    }
}
