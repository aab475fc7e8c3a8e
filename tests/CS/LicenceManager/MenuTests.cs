/*
 * Shows MenuForm and checks that the Associate, View and Export buttons are enabled only when the
 * opened licence file holds a serial number. It also checks that a file that cannot be read keeps
 * those buttons disabled and keeps its text unchanged.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelvoVia.DesignerForWeb.LicenseManager;
using Xunit;

namespace WelvoVia.Tests.CS.LicenceManager;

// The menu of tasks, with Associate, View and Export behind the licence check.
public class MenuTests : LicenceManagerTest
{
    private static MenuForm ShowMenu()
    {
        var menu = new MenuForm();
        menu.Show();
        DialogDriver.WaitFor(() => false, 1); // lets the menu show: Shown, then Activated
        return menu;
    }

    private static bool[] AssignmentTasksEnabled(MenuForm menu)
    {
        // The three assignment buttons are read in a fixed order so a test can compare them with a
        // three-element bool array.
        return new[] { "AssociateUsersButton", "ViewCurrentAssignmentsButton", "ExportToExcelButton" }
            .Select(name => DialogDriver.Find<Button>(menu, name).Enabled).ToArray();
    }

    [Fact]
    public void AssignmentTasksOpenOnlyOnceTheLicenceFileHoldsASerialNumber()
    {
        // The path holds no file yet, and opening it leaves an empty licence file there, as the
        // next line checks.
        OpenLicenseFile(LicenseFile);
        Assert.True(File.Exists(LicenseFile));
        var menu = ShowMenu();
        Assert.Equal(new[] { false, false, false }, AssignmentTasksEnabled(menu));
        Assert.True(DialogDriver.Find<Button>(menu, "AddSerialNumbersButton").Enabled);
        Assert.True(DialogDriver.Find<Label>(menu, "CustomLicensePathLabel").Visible);
        menu.Close();

        // The first menu is closed before this call, which saves a serial number and reopens the
        // file, so the new menu starts from the updated licence file.
        WriteLicenseFile("DW-1001", 2);
        Assert.Equal(new[] { true, true, true }, AssignmentTasksEnabled(ShowMenu()));
    }

    [Fact]
    public void ALicenceFileThatCannotBeReadKeepsTheTasksLockedAndIsNotOverwritten()
    {
        // Text that is not a licence file makes the load fail, leaving IsDataSetLoaded false.
        File.WriteAllText(LicenseFile, "not a licence file");
        var manager = OpenLicenseFile(LicenseFile);

        Assert.False(manager.IsDataSetLoaded);
        Assert.Equal(new[] { false, false, false }, AssignmentTasksEnabled(ShowMenu()));
        // The unchanged text shows that the failed load did not write over the file.
        Assert.Equal("not a licence file", File.ReadAllText(LicenseFile));
    }
}
