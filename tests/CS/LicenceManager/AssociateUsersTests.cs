/*
 * Builds a demo database and writes a licence file with a serial number and seat count, then
 * drives the associate users form. It checks that only an administrator with the right password
 * gets past the database step. It also checks that users are associated until the seats run out,
 * and that the result is saved. The last test views, deletes and exports assignments through the
 * menu forms.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WelvoVia.DesignerForWeb.LicenseManager;
using WelvoVia.Licensing;
using Xunit;

namespace WelvoVia.Tests.CS.LicenceManager;

// Behind the licence check: the test writes a licence file holding a serial number by its
// own call. An ACT! administrator of a fresh demo database associates its users with the serial
// number's seats; the assignments are viewed and exported.
public class AssociateUsersTests : LicenceManagerTest
{
    private readonly string pad;
    private readonly DialogDriver driver;

    public AssociateUsersTests()
    {
        pad = MakeDemo.Build(Path.Combine(Folder, "Demo"));
        // Only the framework's own dialogs are handled. A dialog whose title contains "PAD" is
        // given the demo database; any other is given the export path.
        driver = new DialogDriver(f => { if (f.GetType().Namespace == "System.Windows.Forms") DialogDriver.ChooseFile(f, f.Text.Contains("PAD") ? pad : Path.Combine(Folder, "Assignments.xls")); });
    }

    public override void Dispose()
    {
        driver.Dispose();
        base.Dispose();
    }

    /// <summary>
    /// The database button opens a file dialog that the driver answers with the demo file before
    /// the credentials are typed.
    /// </summary>
    private static AssociateUsersForm LogOn(string user, string password)
    {
        var form = new AssociateUsersForm();
        form.Show();
        DialogDriver.Find<Button>(form, "ActDatabaseButton").PerformClick();
        DialogDriver.Find<TextBox>(form, "ActUsernameTextbox").Text = user;
        DialogDriver.Find<TextBox>(form, "ActPasswordTextbox").Text = password;
        DialogDriver.Find<Button>(form, "NextButton").PerformClick();
        return form;
    }

    [Fact]
    public void AnAdministratorAssociatesUsersUntilTheSeatsAreTaken()
    {
        WriteLicenseFile("DW-3003", 2);
        var form = LogOn("Admin", "admin");
        var remaining = DialogDriver.Find<Label>(form, "LicensesRemainingLabel");
        var associate = DialogDriver.Find<Button>(form, "AssociateUsersButton");
        var users = DialogDriver.Find<ComboBox>(form, "ActUsersComboBox");

        Assert.True(DialogDriver.WaitFor(() => users.Items.Count > 0));
        // Two seats are left, three users can be chosen and the button is enabled.
        Assert.Equal(("2", 3, true), (remaining.Text, users.Items.Count, associate.Enabled));
        associate.PerformClick();
        // Each association takes a seat and removes that user from the list. From 2 seats and 3
        // users, two clicks leave 0 seats and 1 user, and the button is disabled.
        Assert.True(DialogDriver.WaitFor(() => remaining.Text == "1" && associate.Enabled));
        associate.PerformClick();
        Assert.True(DialogDriver.WaitFor(() => remaining.Text == "0"));
        Assert.False(associate.Enabled);
        Assert.Single(users.Items);

        DialogDriver.Find<Button>(form, "NextButton").PerformClick();
        Assert.Empty(driver.Messages);
        // Reading the file back shows that both associations were saved; 2 seats minus 2 users
        // leaves 0 unused.
        var saved = new LicenseFileManager(string.Empty, LicenseFile).Load(LicenseFile, "designerforweb");
        Assert.Equal(2, saved.GetDesignerForWebUsersForLicense("DW-3003").Count);
        Assert.Equal(0, saved.GetUnusedLicenses("DW-3003"));
    }

    [Theory]
    [InlineData("Sam", "standard", "The specified ACT! User is not an Administrator of the selected ACT! Database.")]
    [InlineData("Admin", "wrong", "The username/password is not correct for the selected ACT! Database.")]
    public void OnlyAnAdministratorWithHisPasswordGetsIn(string user, string password, string refusal)
    {
        WriteLicenseFile("DW-3003", 2);
        var form = LogOn(user, password);

        Assert.True(DialogDriver.WaitFor(() => driver.Messages.Count > 0));
        // Both refusals share this prefix, and the form stays on the database selection page.
        Assert.Equal("There is a problem verifying the ACT! Database. " + refusal, driver.Messages[0]);
        Assert.True(DialogDriver.Find<Control>(form, "SelectActDatabaseTabPage").Visible);
    }

    [Fact]
    public void TheAssignmentsAreViewedRemovedAndExportedToExcel()
    {
        WriteLicenseFile("DW-4004", 3);
        var manager = OpenLicenseFile(LicenseFile);
        // One user is added in memory with a fresh id, so the serial number's user count is 1 of 3
        // seats.
        manager.LicenseDataSet.AddUser("DW-4004", "Demo", "Maria", Guid.NewGuid().ToString());
        var menu = new MenuForm();
        menu.Show();

        DialogDriver.Find<Button>(menu, "ExportToExcelButton").PerformClick();
        var workbook = File.ReadAllText(Path.Combine(Folder, "Assignments.xls"));
        Assert.Contains("DW-4004", workbook);
        Assert.Contains("Maria", workbook);
        Assert.StartsWith("The Serial Number assignments were successfully exported", driver.Messages.Single());

        var view = new ViewCurrentAssignmentsForm();
        view.Show(menu);
        var grid = DialogDriver.Find<Infragistics.Win.UltraWinGrid.UltraGrid>(view, "CurrentAssignmentsUltraGrid");
        // userCount is the expression column that counts child users through FK_license_user, so
        // it reads 1 here.
        Assert.Equal(("DW-4004", 1), ((string)grid.Rows[0].Cells["licenseId"].Value, (int)grid.Rows[0].Cells["userCount"].Value));
        // Deleting the row asks for confirmation, which is answered Yes. The cascading relation
        // also deletes that serial number's users, so the saved file has no users and no serial
        // number.
        driver.Answer = DialogResult.Yes;
        grid.Rows[0].Delete();
        DialogDriver.Find<Button>(view, "NextButton").PerformClick();
        Assert.Equal(0, OpenLicenseFile(LicenseFile).LicenseDataSet.user.Rows.Count);
        Assert.False(OpenLicenseFile(LicenseFile).LicenseDataSet.CanAddDesignerForWebLicenses);
    }
}
