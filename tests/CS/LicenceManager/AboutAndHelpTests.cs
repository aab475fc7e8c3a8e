/*
 * Opens a licence file, shows the menu form and clicks its About and Help buttons. A DialogDriver
 * closes the About form and records message boxes.
 */
using System.Linq;
using System.Windows.Forms;
using WelvoVia.DesignerForWeb.LicenseManager;
using Xunit;

namespace WelvoVia.Tests.CS.LicenceManager;

// Help opens the help file (a missing file or viewer is told), About shows the program.
public class AboutAndHelpTests : LicenceManagerTest
{
    [Fact]
    public void AboutShowsTheProgramAndHelpTellsWhenItCannotBeOpened()
    {
        OpenLicenseFile(LicenseFile);
        var menu = new MenuForm();
        menu.Show();
        AboutForm about = null;
        // The handler keeps the form before closing it, so that its logo and labels can still be
        // read afterwards.
        using var driver = new DialogDriver(f => { if (f is AboutForm a) { about = a; a.Close(); } });

        DialogDriver.Find<Button>(menu, "AboutButton").PerformClick();
        Assert.NotNull(about.LogoImage);
        Assert.Equal("WelvoVia License Manager", DialogDriver.Find<Label>(about, "ProductLabel").Text);
        Assert.True(DialogDriver.Find<LinkLabel>(about, "supportLinkLabel").Text.Length > 0);

        // A help path that cannot exist makes Help fail, so its error is the only message
        // recorded.
        SetSetting("HelpFileName", "/nonexistent/WelvoVia License Manager Help.pdf");
        DialogDriver.Find<Button>(menu, "GetHelpButton").PerformClick();
        Assert.StartsWith("The WelvoVia License Manager Help could not be opened.", driver.Messages.Single());
    }
}
