/*
 * Points the activation web service setting at a licence server process and adds a serial number
 * through the form. It checks that the server's refusal is shown and that neither the open data
 * set nor the saved file gains a serial number.
 */
using System;
using System.IO;
using System.Windows.Forms;
using WelvoVia.DesignerForWeb.LicenseManager;
using Xunit;

namespace WelvoVia.Tests.CS.LicenceManager;

// A serial number is added only when the licence server validates it; the stand-in refuses.
public class AddSerialNumberTests : LicenceManagerTest
{
    [Fact]
    public void TheServersRefusalIsShownAndNoSerialNumberIsAdded()
    {
        using var server = new LicenceServerProcess();
        SetSetting("WelvoVia_DesignerForWeb_LicenseManager_ActivationService_Activation", server.Url);
        var manager = OpenLicenseFile(LicenseFile);
        using var driver = new DialogDriver();

        var form = new AddSerialNumberForm();
        form.Show();
        DialogDriver.Find<TextBox>(form, "SerialNumberTextBox").Text = "DW-2002";
        DialogDriver.Find<Button>(form, "AddSerialNumberButton").PerformClick();

        // The refusal arrives only after the server call, so WaitFor pumps messages until its box
        // is recorded.
        Assert.True(DialogDriver.WaitFor(() => driver.Messages.Count > 0));
        Assert.Equal("The Serial Number cannot be verified: The serial number DW-2002 was refused: this licence server validates no serial numbers.", driver.Messages[0]);
        DialogDriver.Find<Button>(form, "NextButton").PerformClick();
        Assert.Equal(0, manager.LicenseDataSet.license.Rows.Count);
        Assert.False(DialogDriver.Find<Button>(form, "AssociateUsersButton").Enabled);
        // Reopening the file shows that nothing was saved.
        Assert.Equal(0, OpenLicenseFile(LicenseFile).LicenseDataSet.license.Rows.Count);
    }
}
