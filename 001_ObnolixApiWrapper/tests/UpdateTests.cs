using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using Xunit;

// update, and the autoupdate / autoupdateauth relaunches, against a packages folder of the test's.
public class UpdateTests : IDisposable
{
    const string Installed = "Update;OK;Latest version successfully installed.";
    readonly string packages = Path.Combine(Path.GetTempPath(), "obnolix-packages-" + Guid.NewGuid().ToString("N"));
    Wrapper wrapper;

    public void Dispose() => wrapper.Dispose();

    Wrapper Start(Dictionary<string, string> settings = null)
    {
        Directory.CreateDirectory(packages);
        return wrapper = new Wrapper(settings, packages);
    }

    void Package(string version, bool withUpdater = true)
    {
        string folder = Directory.CreateDirectory(Path.Combine(packages, "Obnolix.ApiWrapper", version)).FullName;
        File.WriteAllText(Path.Combine(folder, "notes.txt"), "version " + version);
        if (withUpdater)
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "E2AutoUpdater.exe"), Path.Combine(folder, "E2AutoUpdater.exe"));
    }

    [Fact]
    public void UpdateWithoutANewerVersionReportsNoUpdate()
    {
        Start();
        Package("1.0.0.30");
        Assert.Equal("Checking for updates... \r\nFound version 1.0.0.30.\r\nNo update available.", wrapper.Run("update"));
    }

    [Fact]
    public void UpdateWithANewerPackageStartsTheUpdaterAndTheRelaunchReportsIt()
    {
        Start();
        Package("1.0.0.31");
        Assert.Contains("Found version 1.0.0.31.\r\nDownloading update... \r\nDone.\r\nApplying update... ", wrapper.Run("update"));
        Assert.EndsWith(Installed, wrapper.WaitFor(Installed));
    }

    [Fact]
    public void AuthenticateWithAutoUpdateRelaunchesAndWritesTheUpdateAndTheSignIn()
    {
        Start(new Dictionary<string, string> { { "AutoUpdate", "true" } });
        Package("2.0.0.0");
        wrapper.Run("authenticate");
        string response = wrapper.WaitFor("Authentication;OK;User.Name:Demo User");
        Assert.Contains(Installed, response);
        Assert.Contains("Authentication;OK;User.Name:Demo User;Organization.Title:Demo d.o.o.", response);
    }

    [Fact]
    public void AutoUpdateOverrideRunsTheCommandWithoutUpdateAndTheUpdateInsteadWhenFound()
    {
        Start(new Dictionary<string, string> { { "AutoUpdateOverride", "true" } });
        Assert.Contains("Authentication;OK", wrapper.Run("authenticate"));
        Assert.Contains("No update available.\r\nIFStatus;Zavrnjen;if-1", wrapper.Run("ier_niok"));
        Package("1.0.0.31");
        string response = wrapper.Run("ier_niok");
        Assert.Contains("Applying update... ", response);
        Assert.DoesNotContain("IFStatus", response);
        Assert.Contains(Installed, wrapper.WaitFor(Installed));
        Assert.DoesNotContain("Unhandled Exception", wrapper.Errors);
    }

    [Fact]
    public void APackageWithoutTheUpdaterOrAServerErrorReportsTheErrorAndStartsNothing()
    {
        Start();
        Package("1.0.0.31", withUpdater: false);
        Assert.EndsWith("Update;ERROR;The process terminated unexpectedly.", wrapper.Run("update"));
        wrapper.Dispose();
        Assert.EndsWith("Update;ERROR;The process terminated unexpectedly.", wrapper.Run("update"));
        Thread.Sleep(2000);
        Assert.DoesNotContain(Installed, File.ReadAllText(wrapper.ResponsePath));
    }
}
