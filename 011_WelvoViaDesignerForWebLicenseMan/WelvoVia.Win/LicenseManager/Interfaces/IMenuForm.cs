namespace WelvoVia.Win.LicenseManager.Interfaces
{
    /// <summary>
    /// The menu that opens the wizards: a wizard leaves the task to run next in NextStep (0: none).
    /// </summary>
    public interface IMenuForm
    {
        int NextStep { get; set; }
    }
}
