/*
 * Runs a three-tab setup wizard that picks a target web folder, copies the designer files into it
 * and then offers to reset IIS. The base class drives the tabs through PrepareTab and ProcessTab,
 * and this form routes each call by comparing the tab with its three pages. The target folder is
 * found in one of two ways: from a local IIS site and virtual directory read through the ADSI
 * metabase, or from a folder browser. It is kept in selectedPath, which every later step reads.
 * Clicking an install button starts fileCopyBackgroundWorker. Only its successful completion leads
 * to ResetIIS, which starts iisresetBackgroundWorker.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.DirectoryServices;
using System.IO;
using System.Reflection;
using WelvoVia.DesignerForWeb.LicenseManager.Properties;
using WelvoVia.Logging;
using WelvoVia.Utilities;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTabControl;
using System.Diagnostics;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public partial class InitialSetupForm : WizardFormBase
    {
        /// <summary>
        /// Destination folder shared by all steps. It is set by ProcessSelectPath (virtual path) or
        /// SelectPhysicalPathButton_Click (folder path), and cleared when the wizard is restarted
        /// from the next-steps tab.
        /// </summary>
        private string selectedPath = string.Empty;

        public InitialSetupForm()
            : base(Enums.Tasks.InitialSetup)
        {
            InitializeComponent();
        }

        /// <summary>
        /// Routes by identity: a tab that matches none of the three pages gets no preparation.
        /// </summary>
        protected override void PrepareTab(UltraTab tab)
        {
            if (tab.Equals(this.SelectPathTabPage.Tab))
            {
                this.PrepareSelectPath();
            }
            else if (tab.Equals(this.CopyFilesTabPage.Tab))
            {
                this.PrepareCopyFiles();
            }
            else if (tab.Equals(this.NextStepsTabPage.Tab))
            {
                this.PrepareNextSteps();
            }
        }

        /// <summary>
        /// Reports whether the current tab's input is acceptable. A tab matching none of the three
        /// pages yields false.
        /// </summary>
        protected override bool ProcessTab(UltraTab tab)
        {
            bool isValid = false;

            if (tab.Equals(this.SelectPathTabPage.Tab))
            {
                isValid = this.ProcessSelectPath();
            }
            else if (tab.Equals(this.CopyFilesTabPage.Tab))
            {
                isValid = this.ProcessCopyFiles();
            }
            else if (tab.Equals(this.NextStepsTabPage.Tab))
            {
                isValid = this.ProcessNextSteps();
            }

            return isValid;
        }

        #region Tab Prepare/Process

        private void PrepareSelectPath()
        {
            InstructionsLabel.Text = Resources.InitialSetupInstructions_SelectPath;

            try
            {
                // Both lists are cleared first because this method runs again on Retry, whenever
                // the virtual radio button is checked and from the restart button. Without the
                // clear, sites would be listed twice.
                if (WebServerComboBox.Items.Count > 0)
                {
                    WebServerComboBox.Items.Clear();
                }

                if (VirtualDirectoryComboBox.Items.Count > 0)
                {
                    VirtualDirectoryComboBox.Items.Clear();
                }
                
                string serverName = "localhost";

                // ADSI path to the local web service. Enumerating its children throws when IIS
                // cannot be reached, and that failure is handled by the catch block below.
                DirectoryEntry webServerDirectoryEntry = new DirectoryEntry(@"IIS://" + serverName + @"/W3SVC");
                foreach (DirectoryEntry webServerSiteEntry in webServerDirectoryEntry.Children)
                {
                    if (webServerSiteEntry.SchemaClassName == "IIsWebServer")
                    {

                        this.WebServerComboBox.Items.Add(new DirectoryEntryHelper(webServerSiteEntry));

                    }
                }

                // Setting SelectedIndex raises SelectedIndexChanged, which fills the virtual
                // directory list. With no sites the combo stays enabled but empty.
                if (this.WebServerComboBox.Items.Count == 1)
                {
                    this.WebServerComboBox.SelectedIndex = 0;

                    //If there is only one Web Server Instance, lock in the selection.
                    this.WebServerComboBox.Enabled = false;
                }
                else
                {
                    this.WebServerComboBox.Enabled = true;
                }
            }
            catch
            {
                // Retry calls this method again from inside the catch, so each failed retry nests
                // one level deeper until IIS answers or the user cancels.
                DialogResult result = MessageBox.Show(this,
                    "There is a problem accessing the local IIS server instance to select the Virtual Path. Please verify that IIS is running and click \"Retry\". Click \"Cancel\" to select a Physical Path instead.",
                    "Virtual Path unavailable",
                    MessageBoxButtons.RetryCancel,
                    MessageBoxIcon.Warning);

                if (result == System.Windows.Forms.DialogResult.Retry)
                {
                    this.PrepareSelectPath();
                }
                else
                {
                    // Checking this radio button runs PhysicalPathRadioButton_CheckedChanged,
                    // which unchecks the virtual button. That button's handler then disables the
                    // virtual group and does not re-enumerate the sites.
                    this.PhysicalPathRadioButton.Checked = true;
                }
            }
        }

        /// <summary>
        /// A selection is valid only if the resolved folder exists on disk. If it is not valid, a
        /// warning is shown and false is returned.
        /// </summary>
        private bool ProcessSelectPath()
        {
            bool isValidSelection = false;

            if (this.VirtualPathRadioButton.Checked)
            {
                if (this.VirtualDirectoryComboBox.SelectedItem != null)
                {
                    try
                    {
                        DirectoryEntryHelper selectedVirtualDirectory = (DirectoryEntryHelper)this.VirtualDirectoryComboBox.SelectedItem;

                        // selectedPath is overwritten before the existence check, so a virtual
                        // directory whose folder is missing still replaces the earlier value.
                        this.selectedPath = selectedVirtualDirectory.PhysicalPath;
                        if (Directory.Exists(this.selectedPath))
                        {
                            LoggingManager.LogEvent("User selected Virtual Directory", "Virtual Directory: " + selectedVirtualDirectory.Name + " (Physical Path: " + this.selectedPath + ")", TraceEventType.Information);

                            isValidSelection = true;
                        }
                    }
                    catch (Exception exc)
                    {
                        throw exc;
                    }
                }
            }
            else if (this.PhysicalPathRadioButton.Checked)
            {
                // In folder mode, selectedPath holds whatever the folder browser last returned. An
                // empty string fails Directory.Exists.
                if (Directory.Exists(this.selectedPath))
                {
                    LoggingManager.LogEvent("User selected Physical Path", "Physical Path" + this.selectedPath, TraceEventType.Information);

                    isValidSelection = true;
                }
            }

            if (!isValidSelection)
            {
                MessageBox.Show(this, "You must select a valid Web Server Path or Folder Path in order to continue the Initial Setup.",
                    "Valid Path required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }

            return isValidSelection;
        }

        /// <summary>
        /// Runs on each entry to the tab. It resets the status display and re-enables the v11
        /// button so another install can be started.
        /// </summary>
        private void PrepareCopyFiles()
        {
            InstructionsLabel.Text = Resources.InitialSetupInstructions_CopyFiles;
            SelectedPathLabel.Text = this.selectedPath;
            this.CurrentStatusLabel.Text = "Not Started";
            this.DetailsLabel.Text = string.Empty;
            this.btnInstallPre12.Enabled = true;
        }

        /// <summary>
        /// Leaving the copy tab needs no check: it returns true whether or not a copy has run.
        /// </summary>
        private bool ProcessCopyFiles()
        {
            bool isValid = true;

            return isValid;
        }

        private void PrepareNextSteps()
        {
            InstructionsLabel.Text = Resources.InitialSetupInstructions_NextSteps;
            NextStepAddSerialNumbersDescriptionLabel.Text = Resources.AddSerialNumbersDescription;
            NextStepInitialSetupDescriptionLabel.Text = Resources.InitialSetupDescription_NextStep;
        }

        private bool ProcessNextSteps()
        {
            bool isValid = true;
            return isValid;
        }

        #endregion

        /// <summary>
        /// CancelAsync only sets CancellationPending. Both DoWork handlers check that flag once,
        /// before starting, so a copy or reset already under way runs to its end.
        /// </summary>
        protected override void CancelBackgroundWorkers()
        {
            this.fileCopyBackgroundWorker.CancelAsync();
            this.iisresetBackgroundWorker.CancelAsync();
        }

        #region Methods

        /// <summary>
        /// Runs on the worker thread. It reads an install root from a text file under the common
        /// application data folder and strips line breaks from it. It then appends the version
        /// subfolder and copies that folder into selectedPath, writing a log next to the
        /// executable. The returned flag stays false, so the outcome is signalled by exceptions,
        /// which reach RunWorkerCompleted as e.Error.
        /// </summary>
        private bool CopyFiles(FileCopyPathHelper fileCopyPathHelper)
        {
            bool filesCopied = false;

            if (!this.fileCopyBackgroundWorker.CancellationPending)
            {
                try
                {
                    string myDocPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                    string sPath = @"\WelvoVia Results\WelvoVia Designer\InstallPath.dat";

                    System.IO.StreamReader readFile = new System.IO.StreamReader(myDocPath + sPath);
                    // Removing CR and LF keeps a trailing newline out of the path. For example,
                    // "D:\Install\r\n" becomes "D:\Install", and with version "12" the source is
                    // "D:\Install\APFW12".
                    string readText = readFile.ReadToEnd().Replace("\n", "").Replace("\r", "");
                   
                    string actPath;

                    // Only the exact string "11" selects APFW. Any other value, including null,
                    // selects APFW12.
                    if (fileCopyPathHelper.actVersion == "11")
                        actPath = readText + @"\APFW";
                    else
                        actPath = readText + @"\APFW12";

                    string logFile = Path.Combine(fileCopyPathHelper.ExecutingPath, fileCopyPathHelper.InitialSetupLogFileName);

                    Program.LoggingManager.LogEvent("Copying Files and Logging", "Copying files and writing log file to: " + logFile, TraceEventType.Verbose);

                    IO.CopyAllFiles(actPath, this.selectedPath, true, true, logFile);
                    
                    
                }
                catch (Exception exc)
                {
                    // Any failure, including a missing InstallPath.dat, surfaces with this
                    // message, and the original exception is kept as the inner exception.
                    throw new ApplicationException("The installation process could not copy the files.", exc);
                }


            }

            return filesCopied;
        }

        /// <summary>
        /// Asks before restarting IIS; the dialog defaults to No. Yes hands a new Process to the
        /// reset worker so that DoWork can start it, or kill it on cancellation. No clears the wait
        /// state left from the install, and the status label stays at "Pending Web Server Reset".
        /// </summary>
        private void ResetIIS()
        {
            DialogResult result = MessageBox.Show(this, "The local Web Server must be reset to complete the setup of WelvoVia Designer for Web. Would you like to reset the local Web Server now?" + Environment.NewLine + Environment.NewLine + "WARNING: This will reset ALL websites hosted by this server!",
                "Reset Web Server?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);

            if (result == DialogResult.Yes)
            {
                this.UpdateFormStatus("Resetting the local Web Server. Please wait...");
                this.ShowWaitPanel(true);

                Process iisProcess = new Process();
                this.iisresetBackgroundWorker.RunWorkerAsync(iisProcess);
            }
            else
            {
                this.UpdateFormStatus(string.Empty);
                this.ShowWaitPanel(false);

                Program.LoggingManager.LogEvent("User bypassed IISReset", "User selected to bypass IISReset", TraceEventType.Information);
            }
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// PrepareTab is called directly so that the site list is filled when the form is first
        /// shown.
        /// </summary>
        private void InitialSetupForm_Load(object sender, EventArgs e)
        {
            this.tabControl.SelectedTab = this.tabControl.Tabs[0];
            this.PrepareTab(this.tabControl.Tabs[0]);
        }

        /// <summary>
        /// Each radio handler sets the other button to the opposite value. The second handler then
        /// assigns a value the first button already has, so no further change event fires and the
        /// chain stops.
        /// </summary>
        private void VirtualPathRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            this.PhysicalPathRadioButton.Checked = !this.VirtualPathRadioButton.Checked;
            this.VirtualPathGroupBox.Enabled = this.VirtualPathRadioButton.Checked;

            // The sites are listed again each time virtual mode is chosen, so an earlier IIS
            // failure gets a fresh attempt.
            if (this.VirtualPathRadioButton.Checked)
            {
                this.PrepareSelectPath();
            }
        }   

        private void PhysicalPathRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            this.VirtualPathRadioButton.Checked = !this.PhysicalPathRadioButton.Checked;
            this.PhysicalPathGroupBox.Enabled = this.PhysicalPathRadioButton.Checked;
        }

        private void SelectPhysicalPathButton_Click(object sender, EventArgs e)
        {
            // The dialog result is not checked. After Cancel, SelectedPath is still the last
            // folder picked in this dialog, or empty if none was picked.
            this.webPathBrowserDialog.ShowDialog();
            this.selectedPath = this.webPathBrowserDialog.SelectedPath;
            this.PhysicalPathLabel.Text = this.selectedPath;
        }

        private void WebServerComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.WebServerComboBox.SelectedItem != null)
            {
                // The old selection and items are dropped first so that a directory belonging to
                // the previously chosen site cannot stay selected.
                this.VirtualDirectoryComboBox.SelectedItem = null;

                if (this.VirtualDirectoryComboBox.Items.Count > 0)
                {
                    this.VirtualDirectoryComboBox.Items.Clear();
                }
                
                DirectoryEntryHelper selectedWebServer = (DirectoryEntryHelper)this.WebServerComboBox.SelectedItem;

                
                DirectoryEntry directoryEntry = new DirectoryEntry(selectedWebServer.DirectoryEntry.Path + @"/Root");

                string rootPath = "/LM/W3SVC/" + selectedWebServer.DirectoryEntry.Name + "/ROOT";

                foreach (DirectoryEntry directoryPath in directoryEntry.Children)
                {
                    // Children whose AppRoot equals the site's own root application path are
                    // skipped. For site name 1, that path is "/LM/W3SVC/1/ROOT". A child that has
                    // no AppRoot value is listed.
                    if (!rootPath.Equals(directoryPath.Properties["AppRoot"].Value))
                    {
                        this.VirtualDirectoryComboBox.Items.Add(new DirectoryEntryHelper(directoryPath));
                    }
                }

            }
        }

        /// <summary>
        /// Runs on a thread-pool thread. Exceptions thrown here reach
        /// fileCopyBackgroundWorker_RunWorkerCompleted as e.Error. When cancellation is already
        /// pending, no copy runs.
        /// </summary>
        private void fileCopyBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            if (!this.fileCopyBackgroundWorker.CancellationPending)
            {
                try
                {
                    e.Result = this.CopyFiles((FileCopyPathHelper)e.Argument);
                }
                catch (ApplicationException appExc)
                {
                    throw appExc;
                }
            }
            else
            {
                this.UpdateFormStatus("Cancelling installation of WelvoVia Designer for Web. Please wait...");
            }
        }

        /// <summary>
        /// Runs after the copy worker finishes. An error resets the wait state and re-enables the
        /// v11 button so the user can try again. Success leads on to the IIS reset prompt.
        /// </summary>
        private void fileCopyBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                this.DetailsLabel.Text = "There is a problem installing WelvoVia Designer for Web. " + e.Error.Message;
                this.CurrentStatusLabel.Text = "Error";
                MessageBox.Show(this, "Installation has failed for " + this.selectedPath,
                    "Installation Error", MessageBoxButtons.OK, MessageBoxIcon.Error);

                this.LoggingManager.LogEvent("Error installing WelvoVia Designer for Web.", e.Error.ToString(),
                    TraceEventType.Error);

                this.UpdateFormStatus(string.Empty);
                this.ShowWaitPanel(false);
                this.btnInstallPre12.Enabled = true;
            }
            else
            {
                this.CurrentStatusLabel.Text = "Completed Successfully - Pending Web Server Reset";
                this.DetailsLabel.Text = "The local Web Server must be reset in order to complete the setup.";
                MessageBox.Show(this, "Installation completed successfully for " + this.selectedPath,
                    "Success", MessageBoxButtons.OK, MessageBoxIcon.Information);

                this.LoggingManager.LogEvent("Installation completed successfully!", "Installation completed successfully!", TraceEventType.Information);

                this.ResetIIS();
            }  
        }

        /// <summary>
        /// The IsBusy guard stops a second click from calling RunWorkerAsync on a worker that is
        /// still running, which would throw.
        /// </summary>
        private void InstallButton_Click(object sender, EventArgs e)
        {
            if (this.fileCopyBackgroundWorker.IsBusy)
            {
                return;
            }

            LoggingManager.LogEvent("Starting installation.", "Starting installation process.",
                TraceEventType.Information);
            this.UpdateFormStatus("Installing WelvoVia Designer for Web. Please wait...");
            this.ShowWaitPanel(true);
            // Only the v11 button is disabled while the copy runs. The v12+ button stays enabled,
            // so both install handlers return early while the worker is busy.
            this.btnInstallPre12.Enabled = false;
            this.CurrentStatusLabel.Text = "In Progress";

            FileCopyPathHelper fileCopyPathHelper = new FileCopyPathHelper();
            fileCopyPathHelper.DesignerForWebSourcePath = Settings.Default.DesignerForWebSourcePath;
            fileCopyPathHelper.DesignerRegistryPathName = Settings.Default.DesignerRegistryPathName;
            fileCopyPathHelper.InstallPathRegistryKeyName = Settings.Default.InstallPathRegistryKeyName;
            fileCopyPathHelper.ExecutingPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            fileCopyPathHelper.InitialSetupLogFileName = Settings.Default.InitialSetupLog;
            // With "11", CopyFiles copies from the APFW subfolder of the recorded install root.
            fileCopyPathHelper.actVersion = "11";

            fileCopyBackgroundWorker.RunWorkerAsync(fileCopyPathHelper);
        }

        /// <summary>
        /// Same sequence as InstallButton_Click, except that version "12" makes CopyFiles copy from
        /// APFW12.
        /// </summary>
        private void btnInstall12_Click(object sender, EventArgs e)
        {
            if (this.fileCopyBackgroundWorker.IsBusy)
            {
                return;
            }

            LoggingManager.LogEvent("Starting installation.", "Starting installation process.",
               TraceEventType.Information);
            this.UpdateFormStatus("Installing WelvoVia Designer for Web. Please wait...");
            this.ShowWaitPanel(true);
            this.btnInstallPre12.Enabled = false;
            this.CurrentStatusLabel.Text = "In Progress";

            FileCopyPathHelper fileCopyPathHelper = new FileCopyPathHelper();
            fileCopyPathHelper.DesignerForWebSourcePath = Settings.Default.DesignerForWebSourcePath;
            fileCopyPathHelper.DesignerRegistryPathName = Settings.Default.DesignerRegistryPathName;
            fileCopyPathHelper.InstallPathRegistryKeyName = Settings.Default.InstallPathRegistryKeyName;
            fileCopyPathHelper.ExecutingPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            fileCopyPathHelper.InitialSetupLogFileName = Settings.Default.InitialSetupLog;
            fileCopyPathHelper.actVersion = "12";

            fileCopyBackgroundWorker.RunWorkerAsync(fileCopyPathHelper);
        }

        private void AddSerialNumbersButton_Click(object sender, EventArgs e)
        {
            this.SetNextStep(Enums.Tasks.AddSerialNumbers);
        }

        /// <summary>
        /// Restarts the wizard: it clears the chosen folder, lists the IIS sites again and returns
        /// to the first tab.
        /// </summary>
        private void InitialSetupNextStepButton_Click(object sender, EventArgs e)
        {
            this.selectedPath = string.Empty;
            this.PrepareSelectPath();
            this.tabControl.SelectedTab = this.tabControl.Tabs[0];
        }

        #endregion

        /// <summary>
        /// Runs iisreset.exe from the system folder in a hidden window and blocks this worker
        /// thread until it exits. Success here means the process started and exited; its exit code
        /// is not read.
        /// </summary>
        private void iisresetBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            Process iisProcess = (Process)e.Argument;

            if (!this.iisresetBackgroundWorker.CancellationPending)
            {
                Program.LoggingManager.LogEvent("Attempting IISReset", "Attepmting to Reset IIS", TraceEventType.Information);
           
                try
                {
                    // If the system folder is C:\Windows\system32, the command becomes
                    // C:\Windows\system32\iisreset.exe.
                    iisProcess.StartInfo.FileName = Environment.GetFolderPath(Environment.SpecialFolder.System) + @"\iisreset.exe";
                    iisProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    iisProcess.Start();
                    iisProcess.WaitForExit();
                }
                catch (Exception exc)
                {
                    // Wrapping keeps the original message, so the completion handler shows the
                    // same text the process start failed with.
                    throw new ApplicationException(exc.Message, exc);
                }
            }
            else
            {
                this.UpdateFormStatus("Cancelling installation of WelvoVia Designer for Web. Please wait...");

                iisProcess.Kill();
            }
        }

        /// <summary>
        /// Either outcome ends the install's wait state. Only a successful reset moves the status
        /// from "Pending Web Server Reset" to "Completed Successfully".
        /// </summary>
        private void iisresetBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(this, "Resetting the local Web Server failed. This must be performed manually to complete WelvoVia Designer for Web." + Environment.NewLine + Environment.NewLine + "Error details: " + e.Error.Message,
                    "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                Program.LoggingManager.LogEvent("Failure: IISReset", "IISReset failed: " + e.Error.ToString(), TraceEventType.Error);
            }
            else
            {
                MessageBox.Show(this, "The Web Server reset was successful!",
                    "Success", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.CurrentStatusLabel.Text = "Completed Successfully";
                this.DetailsLabel.Text = string.Empty;
                Program.LoggingManager.LogEvent("Success: IISReset", "IISReset completed successfully!", TraceEventType.Information);
            }

            this.UpdateFormStatus(string.Empty);
            this.ShowWaitPanel(false);


        }

    }
}
