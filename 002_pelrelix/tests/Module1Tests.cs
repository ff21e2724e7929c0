using System;
using System.IO;

/// <summary>
/// Runs pelrelix.exe as torderex does: the exe sits in its own folder (fileDefines keeps
/// files/defines.db beside the exe it was started as), and Main gets the request file's path.
/// Each test copies the exe into a fresh temp folder, so tests share no settings or store.
/// </summary>
public class Module1Tests : IDisposable
{
    private readonly string dir;
    private readonly string exe;

    public Module1Tests()
    {
        dir = Path.Combine(Path.GetTempPath(), "pelrelix-" + Guid.NewGuid().ToString("N"));
        exe = EngineProcess.Copy(Path.Combine(dir, "bin"));
    }

    public void Dispose()
    {
        Directory.Delete(dir, true);
    }

    // Exit codes are cut to 8 bits on Unix.
    private static int exitCode(int code)
    {
        return Environment.OSVersion.Platform == PlatformID.Unix ? (code & 0xFF) : code;
    }

    private int run(string name, string xml, out string output)
    {
        return EngineProcess.Run(exe, Path.Combine(dir, name), xml, out output);
    }

    private int setup()
    {
        string output;
        return run("pelrelix_InitialSetup.xml",
            "<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n" +
            "<initialSetup>\n" +
            "  <defines>\n" +
            "    <manageFiles>\n" +
            "      <directory>\\files\\</directory>\n" +
            "      <filename>manage.db</filename>\n" +
            "    </manageFiles>\n" +
            "    <logFiles>\n" +
            "      <directory>\\log\\</directory>\n" +
            "      <filename>pelrelix</filename>\n" +
            "      <rotation>none</rotation>\n" +
            "    </logFiles>\n" +
            "  </defines>\n" +
            "</initialSetup>\n", out output);
    }

    [Fact]
    public void InitialSetupCreatesSettingsAndEmptyStore()
    {
        Assert.Equal(0, setup());
        Assert.True(File.Exists(Path.Combine(dir, "bin", "files", "defines.db")));
        Assert.True(File.Exists(Path.Combine(dir, "bin", "files", "manage.db")));
        Assert.True(File.Exists(Path.Combine(dir, "bin", "log", "pelrelix.log")));
    }

    [Fact]
    public void RequestWithRefusedTagReturnsTheChecksCode()
    {
        Assert.Equal(0, setup());
        string output;
        int rc = run("pelrelix_CreateCert.xml",
            "<beginCertificate action=\"issue\">\n  <unknownTag />\n</beginCertificate>\n", out output);
        Assert.Equal(exitCode(3000), rc);
        Assert.Contains("[3000]", output);
    }
}
