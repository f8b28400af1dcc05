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
    public static void main()
    {
        Console.WriteLine("Enter a");
        string x = Console.ReadLine();
        double answer;
        double a = Convert.ToDouble(x);
        Console.WriteLine("Enter b");
        x = Console.ReadLine();
        double b = Convert.ToDouble(x);
        Console.WriteLine("Enter c");
        x = Console.ReadLine();
        double c = Convert.ToDouble(x);
        double x1, x2;
        // A2 is the denominator 2a, B2 is b squared and B1 is -b; A4 becomes 4ac after the next
        // line.
        double A2 = 2 * a, A4 = 4 * a, B2 = b * b, B1 = -1 * b;
        A4 *= c;
        answer = B2 - A4;
        // For a=1, b=-3, c=2 the discriminant is 9-8=1, giving x1=(3+1)/2=2 and x2=(3-1)/2=1.
        answer = Math.Sqrt(answer);
        answer = B1 + answer;
        answer /= A2;
        x1 = answer;
        // The discriminant is recomputed because answer was overwritten by the first root.
        answer = B2 - A4;
        answer = Math.Sqrt(answer);
        answer = B1 - answer;
        answer /= A2;
        x2 = answer;
        string output = "The answers to x are ";
        x = Convert.ToString(x1);
        output += x + " and ";
        x = Convert.ToString(x2);
        output += x;
        Console.WriteLine(output);
        // Holds the console open until a key is pressed.
        Console.ReadKey();
    }
}
