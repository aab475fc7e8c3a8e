/*
 * The main menu window of the license manager. Each designer-built button routes through
 * PerformTask, which opens a modal dialog or starts the help file. When the dialog closes,
 * PerformTask checks whether the dialog set a NextStep value through the IMenuForm interface, and
 * if so chains into that task. Tooltips and label captions are filled from resource strings when
 * the form is constructed. On load the title and the custom license labels are set; on each
 * activation the user association, assignments and export controls are enabled only while the
 * license data set allows designer licenses.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Web;
using System.Windows.Forms;
using Infragistics.Win;
using WelvoVia.DesignerForWeb.LicenseManager.Enums;
using WelvoVia.DesignerForWeb.LicenseManager.Properties;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public partial class MenuForm : WelvoVia.Win.FormBase, WelvoVia.Win.LicenseManager.Interfaces.IMenuForm
    {
        /// <summary>
        /// Holds the task to run after the current dialog closes, stored as the integer value of a
        /// Tasks member, where 0 means nothing follows. Dialogs write it through IMenuForm.NextStep
        /// and PerformTask reads it.
        /// </summary>
        private int _nextStep;

        public MenuForm()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();

            // Must come after InitializeComponent, because the tooltip manager, buttons and labels
            // are created there.
            InitializeToolTips();
            InitializeLabels();
        }

        #region IMenuForm Members

        /// <summary>
        /// An explicit interface implementation, so the property is reachable only through an
        /// IMenuForm reference; this is why PerformTask casts this before using it.
        /// </summary>
        int WelvoVia.Win.LicenseManager.Interfaces.IMenuForm.NextStep
        {
            get { return this._nextStep; }
            set { this._nextStep = value; }
        }

        #endregion

        #region Private Methods

        private void InitializeToolTips()
        {
            // Each tooltip uses the task's description resource as its body and its name resource
            // as its title. InitializeLabels reuses the same name strings, so a button's tooltip
            // title and its caption match.
            ultraToolTip.SetUltraToolTip(InitialSetupButton, new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(Resources.InitialSetupDescription, ToolTipImage.Default, Resources.InitialSetupName, DefaultableBoolean.True));
            ultraToolTip.SetUltraToolTip(AddSerialNumbersButton, new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(Resources.AddSerialNumbersDescription, ToolTipImage.Default, Resources.AddSerialNumbersName, DefaultableBoolean.True));
            ultraToolTip.SetUltraToolTip(AssociateUsersButton, new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(Resources.AssociateUsersDescription, ToolTipImage.Default, Resources.AssociateUsersName, DefaultableBoolean.True));
            ultraToolTip.SetUltraToolTip(ViewCurrentAssignmentsButton, new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(Resources.ViewCurrentAssignmentsDescription, ToolTipImage.Default, Resources.ViewCurrentAssignmentsName, DefaultableBoolean.True));
            ultraToolTip.SetUltraToolTip(ExportToExcelButton, new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(Resources.ExportToExcelDescription, ToolTipImage.Default, Resources.ExportToExcelName, DefaultableBoolean.True));
            ultraToolTip.SetUltraToolTip(GetHelpButton, new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(Resources.GetHelpDescription, ToolTipImage.Default, Resources.GetHelpName, DefaultableBoolean.True));
            ultraToolTip.SetUltraToolTip(AboutButton, new Infragistics.Win.UltraWinToolTip.UltraToolTipInfo(Resources.AboutDescription, ToolTipImage.Default, Resources.AboutName, DefaultableBoolean.True));
        }

        private void InitializeLabels()
        {
            InitialSetupLabel.Text = Resources.InitialSetupName;
            AddSerialNumbersLabel.Text = Resources.AddSerialNumbersName;
            AssociateUsersLabel.Text = Resources.AssociateUsersName;
            ViewCurrentAssignmentsLabel.Text = Resources.ViewCurrentAssignmentsName;
            ExportToExcelLabel.Text = Resources.ExportToExcelName;
            GetHelpLabel.Text = Resources.GetHelpName;
            AboutLabel.Text = Resources.AboutName;
        }

        private void CheckButtonAvailability()
        {
            // Each button and its label share the same flag, so a disabled task also shows a
            // greyed caption.
            AssociateUsersButton.Enabled = CanAddDesignerLicenses();
            AssociateUsersLabel.Enabled = CanAddDesignerLicenses();
            ViewCurrentAssignmentsButton.Enabled = CanAddDesignerLicenses();
            ViewCurrentAssignmentsLabel.Enabled = CanAddDesignerLicenses();
            ExportToExcelButton.Enabled = CanAddDesignerLicenses();
            ExportToExcelLabel.Enabled = CanAddDesignerLicenses();
        }

        private bool CanAddDesignerLicenses()
        {
            // Reads the flag from the shared Program.LicenseFileManager on every call rather than
            // caching it, so each activation sees the data set as it stands.
            return Program.LicenseFileManager.LicenseDataSet.CanAddDesignerForWebLicenses;
        }

        /// <summary>
        /// Runs one task and then follows any NextStep value set during it. The result is a chain
        /// of tasks that ends when a task leaves NextStep at 0.
        /// </summary>
        private void PerformTask(WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks task)
        {
            // reset task
            (this as WelvoVia.Win.LicenseManager.Interfaces.IMenuForm).NextStep = 0;

            switch (task)
            {
                case Enums.Tasks.AddSerialNumbers:
                    AddSerialNumberForm addSerialNumberForm = new AddSerialNumberForm();
                    addSerialNumberForm.ShowDialog(this);
                    break;

                case Enums.Tasks.AssociateUsers:
                    AssociateUsersForm associateUsersForm = new AssociateUsersForm();
                    associateUsersForm.ShowDialog(this);
                    break;

                case Enums.Tasks.GetHelp:
                    try
                    {
                        // Opens the configured help file with the program the shell associates
                        // with it. Any failure here, such as a missing file or no associated
                        // program, falls through to the warning below.
                        Process.Start(Settings.Default.HelpFileName);
                    }
                    catch (Exception ex)
                    {
                        // Shows the user a warning that the help is a PDF needing a reader, and
                        // logs the exception message as an error.
                        MessageBox.Show(this, "The WelvoVia License Manager Help could not be opened. This file is an Adobe PDF format and requires the Adobe Reader software from http://www.adobe.com.", "Help cannot be opened", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                        Program.LoggingManager.LogEvent("Help cannot be opened", ex.Message, TraceEventType.Error);
                    }
                    break;

                case Enums.Tasks.InitialSetup:
                    InitialSetupForm initialSetupForm = new InitialSetupForm();
                    initialSetupForm.ShowDialog(this);
                    break;

                case Enums.Tasks.ViewCurrentAssignments:
                    ViewCurrentAssignmentsForm viewCurrentAssignmentsForm = new ViewCurrentAssignmentsForm();
                    viewCurrentAssignmentsForm.ShowDialog(this);
                    break;

                case Enums.Tasks.ExportToExcel:
                    // Export does not show the assignments form. It builds the form, prepares the
                    // assignment data, then calls its export handler directly, with this menu
                    // passed as sender.
                    ViewCurrentAssignmentsForm viewCurrentAssignmentsForm2 = new ViewCurrentAssignmentsForm();
                    viewCurrentAssignmentsForm2.PrepareCurrentAssignments();
                    viewCurrentAssignmentsForm2.ExportToExcelButton_Click(this, EventArgs.Empty);
                    break;

                case Enums.Tasks.About:
                    AboutForm aboutForm = new AboutForm();
                    aboutForm.LogoImage = Resources.TLR_Logo;
                    aboutForm.ShowDialog(this);
                    break;
                default:
                    // Reached by any value with no matching case, including a NextStep integer
                    // that maps to no Tasks member through the cast below.
                    throw new ApplicationException("Invalid task provided.");
            }

            // For example, if the initial setup dialog sets NextStep to the value of
            // AddSerialNumbers, the serial number dialog opens right after it closes. The reset at
            // the top of each call keeps a stale value from repeating the same task.
            if (!(this as WelvoVia.Win.LicenseManager.Interfaces.IMenuForm).NextStep.Equals(0))
            {
                PerformTask((WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks)(this as WelvoVia.Win.LicenseManager.Interfaces.IMenuForm).NextStep);
            }
        }

        #endregion

        #region Events

        private void MenuForm_Load(object sender, System.EventArgs e)
        {
            // Replaces the caption set by the designer with the assembly's product name.
            this.Text = this.ProductName;

            bool useCustom = Program.LicenseFileManager.IsCustomLicense;
            this.CustomLicenseLabel.Visible = useCustom;
            this.CustomLicensePathLabel.Visible = useCustom;
            // The path text is set even when both labels stay hidden.
            this.CustomLicensePathLabel.Text = Program.LicenseFileManager.CurrentLicenseFilePath;
        }

        private void MenuForm_Activated(object sender, System.EventArgs e)
        {
            // Activated fires when the form is first shown and again whenever focus returns to it,
            // for example after a modal task dialog closes. Availability is therefore refreshed
            // after every task.
            CheckButtonAvailability();
        }

        private void ExitButton_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Each button handler only names its task; all dialog handling and chaining happens in
        /// PerformTask.
        /// </summary>
        private void InitialSetupButton_Click(object sender, System.EventArgs e)
        {
            PerformTask(Enums.Tasks.InitialSetup);
        }

        private void AddSerialNumbersButton_Click(object sender, System.EventArgs e)
        {
            PerformTask(Enums.Tasks.AddSerialNumbers);
        }

        private void AssociateUsersButton_Click(object sender, System.EventArgs e)
        {
            PerformTask(Enums.Tasks.AssociateUsers);
        }

        private void ViewCurrentAssignmentsButton_Click(object sender, System.EventArgs e)
        {
            PerformTask(Enums.Tasks.ViewCurrentAssignments);
        }

        private void GetHelpButton_Click(object sender, System.EventArgs e)
        {
            PerformTask(Enums.Tasks.GetHelp);
        }

        private void AboutButton_Click(object sender, System.EventArgs e)
        {
            PerformTask(Enums.Tasks.About);
        }

        private void ExportToExcelButton_Click(object sender, EventArgs e)
        {
            PerformTask(Enums.Tasks.ExportToExcel);
        }
        #endregion
    }
}
