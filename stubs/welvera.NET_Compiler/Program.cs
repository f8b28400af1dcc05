// Stand-in for the welvera.NET compiler, a separate program that is not in this repository.
// The editor's Build starts it as welvera.NET_Compiler.exe "<file>". It prints the path it was
// given, and an error with exit code 1 when that file does not exist; it compiles nothing.
using System;
using System.IO;

class Program
{
    static int Main(string[] args)
    {
        string path = args.Length > 0 ? args[0] : "";
        Console.WriteLine(path);
        if (!File.Exists(path))
        {
            Console.WriteLine("error: file not found: " + path);
            return 1;
        }
        return 0;
    }
}
