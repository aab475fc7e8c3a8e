using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelvoVia.DesignerForWeb.LicenseManager;
using Xunit;

namespace WelvoVia.Tests.CS.LicenceManager;

// Initial Setup copies the web designer's files (the Designer's install folder, as its
// InstallPath.dat names it) into a chosen folder. There is no IIS here: the site lookup fails as
// the code handles it. InstallPath.dat is saved before the test and put back after it.
public class InitialSetupTests : LicenceManagerTest
{
    private static readonly string DesignerFolder = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WelvoVia Results", "WelvoVia Designer");
    private static readonly string InstallPathFile = Path.Combine(DesignerFolder, "InstallPath.dat");

    private readonly bool resultsFolderExisted = Directory.Exists(Path.GetDirectoryName(DesignerFolder));
    private readonly bool folderExisted = Directory.Exists(DesignerFolder);
    private readonly byte[] savedInstallPath = File.Exists(InstallPathFile) ? File.ReadAllBytes(InstallPathFile) : null;

    public override void Dispose()
    {
        // Initial Setup leaves InstallPath.dat open until its reader is collected.
        GC.Collect();
        GC.WaitForPendingFinalizers();
        if (savedInstallPath != null) File.WriteAllBytes(InstallPathFile, savedInstallPath);
        else File.Delete(InstallPathFile);
        if (!folderExisted) Directory.Delete(DesignerFolder);
        if (!resultsFolderExisted) Directory.Delete(Path.GetDirectoryName(DesignerFolder));
        base.Dispose();
    }

    [Fact]
    public void TheWebDesignerFilesAreCopiedIntoTheChosenFolder()
    {
        var install = Path.Combine(Folder, "Designer");
        Directory.CreateDirectory(Path.Combine(install, "APFW12", "bin"));
        File.WriteAllText(Path.Combine(install, "APFW12", "default.aspx"), "page");
        File.WriteAllText(Path.Combine(install, "APFW12", "bin", "Designer.dll"), "library");
        Directory.CreateDirectory(DesignerFolder);
        File.WriteAllText(InstallPathFile, install + Environment.NewLine);
        var site = Path.Combine(Folder, "ActWeb");
        Directory.CreateDirectory(site);
        OpenLicenseFile(LicenseFile);

        var form = new InitialSetupForm();
        Field<FolderBrowserDialog>(form, "webPathBrowserDialog").SelectedPath = site;
        using var driver = new DialogDriver(f => { if (f != form) f.DialogResult = DialogResult.OK; });
        form.Show();
        Assert.StartsWith("There is a problem accessing the local IIS server instance", driver.Messages.First());
        Assert.True(DialogDriver.Find<RadioButton>(form, "PhysicalPathRadioButton").Checked);

        DialogDriver.Find<Button>(form, "SelectPhysicalPathButton").PerformClick();
        DialogDriver.Find<Button>(form, "NextButton").PerformClick();
        DialogDriver.Find<Button>(form, "btnInstall12").PerformClick();
        // A second click while the copy runs is ignored (the button stays enabled).
        DialogDriver.Find<Button>(form, "btnInstall12").PerformClick();

        Assert.True(DialogDriver.WaitFor(() => driver.Messages.Any(m => m.StartsWith("The local Web Server must be reset"))));
        Assert.Contains("Installation completed successfully for " + site, driver.Messages);
        Assert.Equal("page", File.ReadAllText(Path.Combine(site, "default.aspx")));
        Assert.Equal("library", File.ReadAllText(Path.Combine(site, "bin", "Designer.dll")));
        var log = Path.Combine(Path.GetDirectoryName(typeof(InitialSetupForm).Assembly.Location), "InitialSetup.log");
        Assert.Contains(Path.Combine(site, "bin", "Designer.dll"), File.ReadAllLines(log));
    }
}
