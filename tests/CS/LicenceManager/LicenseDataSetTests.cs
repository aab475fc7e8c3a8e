/*
 * Checks how LicenseDataSet counts the seats of each serial number, and that LicenseFileManager's
 * Save and Load carry licences and their users through a licence file.
 */
using System;
using WelvoVia.Licensing;
using Xunit;

namespace WelvoVia.Tests.CS.LicenceManager;

// The seat counting and the licence file that the jobs rest on.
public class LicenseDataSetTests : LicenceManagerTest
{
    /// <summary>
    /// Builds and adds one licence row from a serial number, seat count and product id.
    /// </summary>
    private static LicenseDataSet.licenseRow AddLicense(LicenseDataSet data, string serialNumber, int seats, string productId)
    {
        var license = data.license.NewlicenseRow();
        license.licenseId = serialNumber;
        license.count = seats;
        license.productId = productId;
        data.license.AddlicenseRow(license);
        return license;
    }

    [Fact]
    public void ASerialNumberTakesNoMoreUsersThanItHasSeats()
    {
        var data = new LicenseDataSet();
        AddLicense(data, "DW-1", 1, "CALMETIX_DW");
        AddLicense(data, "DW-2", 1, "CALMETIX_DW");
        // This user fills DW-1's only seat, while DW-2 keeps its seat free, which gives the pair
        // (0, 1).
        data.AddUser("DW-1", "Demo", "Admin", Guid.NewGuid().ToString());

        Assert.Equal((0, 1), (data.GetUnusedLicenses("DW-1"), data.GetUnusedLicenses("DW-2")));
        // A second user on a serial number with no seat left is refused with ApplicationException.
        Assert.Throws<ApplicationException>(() => data.AddUser("DW-1", "Demo", "Maria", Guid.NewGuid().ToString()));
        // A serial number that is not in the set reports zero unused seats rather than failing.
        Assert.Equal(0, data.GetUnusedLicenses("DW-9"));
    }

    [Fact]
    public void TheLicenceFileKeepsTheProductsSerialNumbersAndTheirUsers()
    {
        var manager = OpenLicenseFile(LicenseFile);
        AddLicense(manager.LicenseDataSet, "DW-5", 2, "CALMETIX_DW");
        AddLicense(manager.LicenseDataSet, "OTHER-1", 5, "OTHER");
        manager.LicenseDataSet.AddUser("DW-5", "Demo", "Sam", Guid.NewGuid().ToString());
        manager.Save(LicenseFile);

        // Two licences were saved but the loaded set holds one row, so OTHER-1 is not kept.
        var loaded = new LicenseFileManager(string.Empty).Load(LicenseFile, "designerforweb");
        Assert.Equal(1, loaded.license.Rows.Count);
        // Two seats minus Sam leaves one, which shows that the user was saved and loaded with the
        // licence.
        Assert.Equal(1, loaded.GetUnusedLicenses("DW-5"));
        Assert.Equal("Sam", loaded.GetDesignerForWebUsersForLicense("DW-5")[0]["name"]);
    }
}
