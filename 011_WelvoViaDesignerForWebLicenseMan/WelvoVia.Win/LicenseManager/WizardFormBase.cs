using System;
using System.Drawing;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTabControl;
using WelvoVia.Licensing;
using WelvoVia.Win.LicenseManager.Interfaces;

namespace WelvoVia.Win.LicenseManager
{
    /// <summary>
    /// Wizard of one licence manager task: the task's title and image, instructions, one tab page a
    /// step (tabControl, its tab strip hidden), Back/Next (Finish on the last step)/Cancel, a status
    /// line and a wait indicator. Next asks the derived form to process the current step and moves on
    /// when it agrees; each step shown is prepared by the derived form first.
    /// </summary>
    public abstract partial class WizardFormBase : FormBase
    {
        private bool _bypassCancelConfirmation;
        private bool _closeOnly;

        protected WizardFormBase()
        {
            InitializeComponent();
        }

        #region Setup

        protected void SetupForm(int task)
        {
            this.SetupForm(task, false);
        }

        protected void SetupForm(int task, bool bypassCancelConfirmation)
        {
            this.SetupForm(task, bypassCancelConfirmation, false);
        }

        /// <param name="bypassCancelConfirmation">Cancel closes without asking.</param>
        /// <param name="closeOnly">Only a Close button: no Back and Next.</param>
        protected void SetupForm(int task, bool bypassCancelConfirmation, bool closeOnly)
        {
            _bypassCancelConfirmation = bypassCancelConfirmation;
            _closeOnly = closeOnly;
            this.SetCurrentTask(task);
        }

        /// <summary>
        /// Shows the task's title and image.
        /// </summary>
        protected void SetCurrentTask(int task, Image taskImage)
        {
            this.TaskPictureBox.Image = taskImage;
            this.TaskTitleLabel.Text = this.GetTaskTitle(task);
            this.Text = this.TaskTitleLabel.Text;
        }

        protected abstract void SetCurrentTask(int task);

        protected abstract string GetTaskTitle(int task);

        #endregion

        #region Licence file

        protected abstract LicenseDataSet CurrentLicenseDataSet { get; }

        protected abstract bool IsCustomLicense { get; }

        protected abstract string CurrentLicenseFilePath { get; }

        /// <summary>
        /// Saves the licence file through the program (which this assembly cannot reach).
        /// </summary>
        protected abstract void CallProgramSaveLicenseFile();

        protected void SaveLicenseFile()
        {
            this.CallProgramSaveLicenseFile();
        }

        #endregion

        #region Steps

        /// <summary>
        /// Prepares the step's page before it shows.
        /// </summary>
        protected virtual void PrepareTab(UltraTab tab)
        {
        }

        /// <summary>
        /// Finishes the step when Next is clicked; false keeps the wizard on it.
        /// </summary>
        protected virtual bool ProcessTab(UltraTab tab)
        {
            return true;
        }

        protected virtual void CancelBackgroundWorkers()
        {
        }

        protected virtual void WizardFormBase_Load(object sender, EventArgs e)
        {
            this.CustomLicenseLabel.Visible = this.IsCustomLicense;
            this.CustomLicenseLabel.Text = "License: " + this.CurrentLicenseFilePath;
            if (this.tabControl.SelectedTab != null)
            {
                this.PrepareTab(this.tabControl.SelectedTab);
                this.UpdateButtons();
            }
        }

        private void tabControl_SelectedTabChanged(object sender, SelectedTabChangedEventArgs e)
        {
            this.PrepareTab(e.Tab);
            this.UpdateButtons();
        }

        private void UpdateButtons()
        {
            int step = this.tabControl.SelectedTab.Index;
            this.BackButton.Visible = !_closeOnly;
            this.NextButton.Visible = !_closeOnly;
            this.BackButton.Enabled = step > 0;
            this.NextButton.Text = step == this.tabControl.Tabs.Count - 1 ? "&Finish" : "&Next >";
            this.WizardCancelButton.Text = _closeOnly ? "&Close" : "Cancel";
        }

        protected void NextButton_Click(object sender, EventArgs e)
        {
            UltraTab tab = this.tabControl.SelectedTab;
            if (!this.ProcessTab(tab))
            {
                return;
            }
            if (tab.Index == this.tabControl.Tabs.Count - 1)
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            else
            {
                this.tabControl.SelectedTab = this.tabControl.Tabs[tab.Index + 1];
            }
        }

        private void BackButton_Click(object sender, EventArgs e)
        {
            this.tabControl.SelectedTab = this.tabControl.Tabs[this.tabControl.SelectedTab.Index - 1];
        }

        private void WizardCancelButton_Click(object sender, EventArgs e)
        {
            if (!_bypassCancelConfirmation && MessageBox.Show(this, "Are you sure you want to cancel " + this.Text + "?", "Cancel",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
            {
                return;
            }
            this.CancelBackgroundWorkers();
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Leaves the task to run next to the menu that opened this wizard, and closes the wizard.
        /// </summary>
        protected void SetNextStep(int task)
        {
            ((IMenuForm)this.Owner).NextStep = task;
            this.Close();
        }

        #endregion

        #region Status and prompts

        /// <summary>
        /// Shows the status text (also when called from a background worker).
        /// </summary>
        protected void UpdateFormStatus(string status)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new Action<string>(this.UpdateFormStatus), status);
                return;
            }
            this.StatusLabel.Text = status;
        }

        protected void ShowWaitPanel(bool show)
        {
            this.WaitPanel.Visible = show;
        }

        protected DialogResult GetDeleteLicenseRowPrompt()
        {
            return this.Confirm("Are you sure you want to remove the selected Serial Number(s)? The ACT! Users associated with them are removed as well.", "Remove Serial Number(s)?");
        }

        protected DialogResult GetDeleteActUsersRowPrompt()
        {
            return this.Confirm("Are you sure you want to remove the selected ACT! User(s) from the Serial Number?", "Remove ACT! User(s)?");
        }

        protected DialogResult GetDeleteSerialNumberOrLicenseRowPrompt()
        {
            return this.Confirm("Are you sure you want to remove the selected Serial Number(s) or ACT! User(s)? The ACT! Users associated with a removed Serial Number are removed as well.", "Remove Serial Number(s) or ACT! User(s)?");
        }

        private DialogResult Confirm(string text, string caption)
        {
            return MessageBox.Show(this, text, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);
        }

        #endregion

        /// <summary>
        /// Shows the instructions, which are written as HTML fragments, as plain text.
        /// </summary>
        private class InstructionsTextLabel : Label
        {
            public override string Text
            {
                get { return base.Text; }
                set
                {
                    string text = Regex.Replace(value ?? string.Empty, @"<br\s*/?>\s*", Environment.NewLine);
                    base.Text = WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", string.Empty));
                }
            }
        }
    }
}
