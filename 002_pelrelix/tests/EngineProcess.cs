using System;
using System.Diagnostics;
using System.IO;

/// <summary>
/// pelrelix.exe run as torderex runs it: a copy in a folder of its own (fileDefines keeps its
/// settings and store beside the exe it was started as), started with the request file's path.
/// </summary>
static class EngineProcess
{
    /// <summary>
    /// Copies the engine and the library it loads into the folder; returns the engine's path.
    /// </summary>
    public static string Copy(string folder)
    {
        Directory.CreateDirectory(folder);
        string exe = Path.Combine(folder, "pelrelix.exe");
        File.Copy(typeof(Module1).Assembly.Location, exe);
        File.Copy(typeof(Org.BouncyCastle.Pkcs.Pkcs12Store).Assembly.Location, Path.Combine(folder, "BouncyCastle.Cryptography.dll"));
        return exe;
    }

    /// <summary>
    /// Writes the request and runs the engine on it (under Mono through mono with MONO_IOMAP=all,
    /// with the stand-in card's file when card is set), in the request's folder. Returns the exit
    /// code (cut to 8 bits on Unix) and what the engine printed.
    /// </summary>
    public static int Run(string exe, string request, string xml, out string output, string card = null)
    {
        File.WriteAllText(request, xml);
        ProcessStartInfo psi = new ProcessStartInfo(exe, "\"" + request + "\"");
        if (Type.GetType("Mono.Runtime") != null)
        {
            psi = new ProcessStartInfo("mono", "\"" + exe + "\" \"" + request + "\"");
            psi.EnvironmentVariables["MONO_IOMAP"] = "all";
        }
        if (card != null)
        {
            psi.EnvironmentVariables["PELRELIX_JPKI_CARD"] = card;
            psi.EnvironmentVariables["PELRELIX_JPKI_PIN"] = "1234";
        }
        psi.WorkingDirectory = Path.GetDirectoryName(request);
        psi.UseShellExecute = false;
        psi.RedirectStandardOutput = true;
        using (Process p = Process.Start(psi))
        {
            output = p.StandardOutput.ReadToEnd();
            p.WaitForExit();
            return p.ExitCode;
        }
    }

    /// <summary>
    /// Runs openssl in the folder; returns its exit code and what it printed (its errors are
    /// read and dropped).
    /// </summary>
    public static int Openssl(string folder, string args, out string output)
    {
        ProcessStartInfo psi = new ProcessStartInfo("openssl", args);
        psi.WorkingDirectory = folder;
        psi.UseShellExecute = false;
        psi.RedirectStandardOutput = true;
        psi.RedirectStandardError = true;
        using (Process p = Process.Start(psi))
        {
            output = p.StandardOutput.ReadToEnd();
            p.StandardError.ReadToEnd();
            p.WaitForExit();
            return p.ExitCode;
        }
    }
}
