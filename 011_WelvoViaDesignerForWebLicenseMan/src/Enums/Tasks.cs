/*
 * Task identifiers with explicit values from 0, None, through 7, About.
 */
namespace WelvoVia.DesignerForWeb.LicenseManager.Enums
{
    public enum Tasks
    {
        None = 0,
        InitialSetup = 1,
        AddSerialNumbers = 2,
        AssociateUsers = 3,
        ViewCurrentAssignments = 4,
        ExportToExcel = 5,
        GetHelp = 6,
        About = 7
    }
}
