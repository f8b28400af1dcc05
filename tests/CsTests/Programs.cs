using System.Diagnostics;
using System.IO;

// Runs a part as the README starts it (start.sh), with the given standard input.
static class Programs
{
    public static readonly string Root = FindRoot();

    static string FindRoot()
    {
        string dir = Path.GetDirectoryName(typeof(Programs).Assembly.Location);
        while (!File.Exists(Path.Combine(dir, "start.sh")))
            dir = Path.GetDirectoryName(dir);
        return dir;
    }

    // Returns standard output and error together; exitCode is the program's.
    public static string Start(string input, out int exitCode, params string[] args)
    {
        var psi = new ProcessStartInfo("bash", "\"" + Root + "/start.sh\" " + string.Join(" ", args))
        {
            UseShellExecute = false,
            RedirectStandardInput = true,
            RedirectStandardOutput = true,
            RedirectStandardError = true,
        };
        using (var p = Process.Start(psi))
        {
            p.StandardInput.Write(input);
            p.StandardInput.Close();
            var error = p.StandardError.ReadToEndAsync();
            string output = p.StandardOutput.ReadToEnd();
            p.WaitForExit();
            exitCode = p.ExitCode;
            return output + error.Result;
        }
    }

    public static string Start(string input, params string[] args)
    {
        int exitCode;
        return Start(input, out exitCode, args);
    }

    // The folder a part runs in, where it writes the files its code names.
    public static string Out(string part)
    {
        return Path.Combine(Root, "out", part);
    }
}
