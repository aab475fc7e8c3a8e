using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using WelvoVia.DesignerForWeb.LicenseManager;
using WelvoVia.Licensing;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace WelvoVia.Tests.CS.LicenceManager;

/// <summary>
/// One run of the licence manager for a test: a licence file of its own in a temp folder, opened
/// as Program.Initialize opens it (as with /o), and the forms' background workers reporting back
/// on the test's thread.
/// </summary>
public abstract class LicenceManagerTest : IDisposable
{
    private static readonly Type Program = typeof(MenuForm).Assembly.GetType("WelvoVia.DesignerForWeb.LicenseManager.Program");
    private readonly SynchronizationContext previousContext = SynchronizationContext.Current;

    protected readonly string Folder = Path.Combine(Path.GetTempPath(), "licman-" + Guid.NewGuid().ToString("N"));
    protected string LicenseFile => Path.Combine(Folder, "Licenses.tlc");

    protected LicenceManagerTest()
    {
        Directory.CreateDirectory(Folder);
        SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
    }

    /// <summary>Starts the program's licence file handling on the test's licence file.</summary>
    protected static LicenseFileManager OpenLicenseFile(string path)
    {
        var manager = new LicenseFileManager(string.Empty, path);
        Program.GetField("LicenseFileManager").SetValue(null, manager);
        Program.GetMethod("LoadLicenseFile").Invoke(null, null);
        return manager;
    }

    /// <summary>Writes a licence file holding a serial number, by the test's own call.</summary>
    protected void WriteLicenseFile(string serialNumber, int seats)
    {
        var manager = OpenLicenseFile(LicenseFile);
        var license = manager.LicenseDataSet.license.NewlicenseRow();
        license.licenseId = serialNumber;
        license.count = seats;
        license.productId = "CALMETIX_DW";
        manager.LicenseDataSet.license.AddlicenseRow(license);
        manager.Save(LicenseFile);
        OpenLicenseFile(LicenseFile);
    }

    /// <summary>Sets one of the program's settings, as its .config file would.</summary>
    protected static void SetSetting(string name, object value)
    {
        var settings = typeof(MenuForm).Assembly.GetType("WelvoVia.DesignerForWeb.LicenseManager.Properties.Settings");
        var instance = (System.Configuration.ApplicationSettingsBase)settings.GetProperty("Default").GetValue(null);
        instance[name] = value;
    }

    /// <summary>Reads a private field of a form (a control or a component the user would click).</summary>
    protected static T Field<T>(object form, string name)
    {
        return (T)form.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
    }

    public virtual void Dispose()
    {
        foreach (var form in Application.OpenForms.Cast<Form>().ToList()) form.Dispose();
        SynchronizationContext.SetSynchronizationContext(previousContext);
        Directory.Delete(Folder, true);
    }
}
