/*
 * Runs MySetupAction.Install against a temporary install folder. The folder holds an empty
 * Search.exe and a config with one old connection string, and targetdir and DataSource are passed
 * as an installer would pass them. One test expects the conn entry rewritten to point at the given
 * database file. The other expects a failure and an untouched config when that file does not
 * exist.
 */
using System;
using System.Collections;
using System.Configuration.Install;
using System.IO;
using MyCustomAction;
using Xunit;

public class MySetupActionTests : IDisposable
{
    /// <summary>
    /// A fresh folder per test instance, with a trailing slash because the code below joins file
    /// names by plain concatenation.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()) + "/";
    const string OldConfig = "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<configuration>\n  <connectionStrings>\n    <add name=\"conn\" connectionString=\"Data Source=old.mdb\" />\n  </connectionStrings>\n</configuration>";

    public MySetupActionTests()
    {
        Directory.CreateDirectory(dir);
        File.WriteAllText(dir + "Search.exe", "");
        File.WriteAllText(dir + "Search.exe.config", OldConfig);
    }

    public void Dispose() { Directory.Delete(dir, true); }

    void Install(string dataSource)
    {
        MySetupAction action = new MySetupAction();
        action.Context = new InstallContext();
        action.Context.Parameters["targetdir"] = dir;
        action.Context.Parameters["DataSource"] = dataSource;
        // Install takes the installer's saved-state dictionary; an empty one is enough here.
        action.Install(new Hashtable());
    }

    [Fact]
    public void InstallWritesConnectionStringForPresentDatabase()
    {
        File.WriteAllBytes(dir + "base.db", new byte[0]);
        Install(dir + "base.db");
        string config = File.ReadAllText(dir + "Search.exe.config");
        Assert.Contains("name=\"conn\"", config);
        Assert.Contains("Data Source=" + dir + "base.db", config);
        Assert.DoesNotContain("old.mdb", config);
    }

    [Fact]
    public void InstallFailsForMissingDatabaseAndLeavesConfig()
    {
        Assert.ThrowsAny<Exception>(() => Install(dir + "missing.db"));
        Assert.Equal(OldConfig, File.ReadAllText(dir + "Search.exe.config"));
    }
}
