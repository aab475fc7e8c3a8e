/*
 * Runs a three-step wizard that links users of an ACT! database to license serial numbers held in
 * CurrentLicenseDataSet. The first step takes a PAD file path and credentials, then checks on a
 * background worker that they log on as an administrator. The second step lists the database's
 * users, minus those already assigned to the chosen serial, and lets the user add or remove
 * assignments against the license's remaining count. Every change to the serial, the
 * inactive-users option or the assignments restarts a second worker that rebuilds that list. The
 * credentials object is shared by all steps and handed to both workers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Act.Framework;
using Act.Framework.Users;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public partial class AssociateUsersForm : WizardFormBase
    {
        /// <summary>
        /// Shared across every step: the file picker fills Path, the first step fills Username and
        /// Password, the logon fills Database, and ConnectionVerified carries the verification
        /// result back into ProcessSelectActDatabase.
        /// </summary>
        private ActDatabaseCredentials actDatabaseCredentials = new ActDatabaseCredentials();

        #region Constructor

        /// <summary>
        /// The task value passed to the base class identifies this wizard as the associate-users
        /// flow.
        /// </summary>
        public AssociateUsersForm()
            : base(Enums.Tasks.AssociateUsers)
        {
            InitializeComponent();
        }

        #endregion

        #region ProcessTab method overrides

        /// <summary>
        /// Called on entry to a tab; a tab that is none of the three gets no preparation.
        /// </summary>
        protected override void PrepareTab(Infragistics.Win.UltraWinTabControl.UltraTab tab)
        {
            if (tab.Equals(SelectActDatabaseTabPage.Tab))
            {
                PrepareSelectActDatabase();
            }
            else if (tab.Equals(AddActUsersTabPage.Tab))
            {
                PrepareAddActUsers();
            }
            else if (tab.Equals(NextStepsTabPage.Tab))
            {
                PrepareNextSteps();
            }
        }

        /// <summary>
        /// Returns false for any tab that is not one of the three, so only a step's own Process
        /// method can report success.
        /// </summary>
        protected override bool ProcessTab(Infragistics.Win.UltraWinTabControl.UltraTab tab)
        {
            bool processTab = false;
            if (tab.Equals(SelectActDatabaseTabPage.Tab))
            {
                processTab = ProcessSelectActDatabase();
            }
            else if (tab.Equals(AddActUsersTabPage.Tab))
            {
                processTab = ProcessAddActUsers();
            }
            else if (tab.Equals(NextStepsTabPage.Tab))
            {
                processTab = ProcessNextSteps();
            }
            return processTab;
        }

        #endregion

        #region Methods

        /// <summary>
        /// The label is written only when a path exists, so it keeps "(none selected)" until a file
        /// is chosen.
        /// </summary>
        private void PrepareSelectActDatabase()
        {
            InstructionsLabel.Text = Properties.Resources.AssociateUsersInstructions_SelectActDatabase;
            if (!string.IsNullOrEmpty(actDatabaseCredentials.Path))
            {
                ActDatabaseLabel.Text = actDatabaseCredentials.Path;
            }
            ActUsernameTextbox.Text = actDatabaseCredentials.Username;
            ActPasswordTextbox.Text = actDatabaseCredentials.Password;
        }

        /// <summary>
        /// Runs in two passes. The first starts the verify worker and returns false, since the
        /// result is not known yet. The completion handler then marks the credentials verified and
        /// calls NextButton_Click. If this method runs again with ConnectionVerified set, it
        /// returns true and clears the flag, so returning to this step later verifies again.
        /// </summary>
        private bool ProcessSelectActDatabase()
        {
            bool isValid = false;
            // Checks run in order: a path must be chosen, then a username; the password may be
            // empty.
            if (!actDatabaseCredentials.ConnectionVerified)
            {
                if (!string.IsNullOrEmpty(actDatabaseCredentials.Path))
                {
                    if (!string.IsNullOrEmpty(ActUsernameTextbox.Text))
                    {
                        actDatabaseCredentials.Username = ActUsernameTextbox.Text;
                        actDatabaseCredentials.Password = ActPasswordTextbox.Text;

                        UpdateFormStatus("Validating Username and Password against ACT! Database. Please wait...");
                        ShowWaitPanel(true);
                        // The inputs are locked so they cannot change while the worker reads the
                        // same credentials object.
                        EnableVerifyDatabaseControls(false);

                        verifyActDatabaseBackgroundWorker.RunWorkerAsync(actDatabaseCredentials);
                    }
                    else
                    {
                        System.Windows.Forms.MessageBox.Show(this, "The ACT! Username is required. Please enter a valid Username for the selected ACT! Database.", "ACT! Username is required!",
                            System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                        ActUsernameTextbox.Focus();
                    }
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(this, "A valid ACT! Database PAD file is required. Please click the Select ACT! Database button to locate the desired PAD file.", "ACT! Database PAD file is required!",
                        System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    ActDatabaseButton.Focus();
                }
            }
            else
            {
                isValid = actDatabaseCredentials.ConnectionVerified;
                actDatabaseCredentials.ConnectionVerified = false;
            }
            return isValid;
        }

        /// <summary>
        /// Binds the serial combo and the user grid to the shared dataset, selects the first
        /// serial, and starts loading the users that can still be assigned.
        /// </summary>
        private void PrepareAddActUsers()
        {
            InstructionsLabel.Text = Properties.Resources.AssociateUsersInstructions_AddActUsers;
            SelectedActDatabaseLabel.Text = actDatabaseCredentials.Database;

            SerialNumberComboBox.DataSource = CurrentLicenseDataSet.license;
            AssociateActUsersUltraGrid.DataSource = CurrentLicenseDataSet.user;

            if (SerialNumberComboBox.Rows.Count > 0)
            {
                // The handler is detached while the first row is selected because it would start
                // the retrieve worker itself, and the UpdateActUsers call below would then call
                // RunWorkerAsync on a busy BackgroundWorker, which throws
                // InvalidOperationException.
                SerialNumberComboBox.ValueChanged -= new EventHandler(SerialNumberComboBox_ValueChanged);
                SerialNumberComboBox.SelectedRow = SerialNumberComboBox.Rows[0];
                // Filters the grid by hand, because the detached handler would otherwise have done
                // this.
                CurrentLicenseDataSet.FilterDesignerUsersByLicense(SerialNumberComboBox.Value.ToString());
                SerialNumberComboBox.ValueChanged += new EventHandler(SerialNumberComboBox_ValueChanged);

                // With one serial there is nothing to choose, so the combo is locked; with zero
                // rows no serial is selected and the list is loaded with no serial number.
                if (SerialNumberComboBox.Rows.Count == 1)
                {
                    SerialNumberComboBox.Enabled = false;
                }
            }

            UpdateActUsers();
        }

        /// <summary>
        /// Saves the license file and always reports success, so leaving this step cannot be
        /// blocked here.
        /// </summary>
        private bool ProcessAddActUsers()
        {
            bool retValue = true;
            SaveLicenseFile();
            return retValue;
        }

        private void PrepareNextSteps()
        {
            InstructionsLabel.Text = Properties.Resources.AssociateUsersInstructions_NextSteps;
            NextStepAddUsersDescriptionLabel.Text = Properties.Resources.AssociateUsersDescription_NextStep;
            NextStepViewCurrentAssignmentsDescriptionLabel.Text = Properties.Resources.ViewCurrentAssignmentsDescription;
        }

        private bool ProcessNextSteps()
        {
            bool isValid = true;
            return isValid;
        }

        /// <summary>
        /// Locks or unlocks the inputs of the first step while verification runs.
        /// </summary>
        private void EnableVerifyDatabaseControls(bool enable)
        {
            ActUsernameTextbox.Enabled = enable;
            ActPasswordTextbox.Enabled = enable;
            ActDatabaseButton.Enabled = enable;
        }

        /// <summary>
        /// Locks or unlocks the second step's inputs while users load; the retrieve completion
        /// handler may then lock the user combo and the add button again.
        /// </summary>
        private void EnableAssociateUsersControls(bool enable)
        {
            SerialNumberComboBox.Enabled = enable;
            ActUsersComboBox.Enabled = enable;
            AssociateUsersButton.Enabled = enable;
            AssociateActUsersUltraGrid.Enabled = enable;
            IncludeInactiveUsersCheckbox.Enabled = enable;
        }

        /// <summary>
        /// Logs on with the given credentials and records the database name on that same object. It
        /// returns IsLoggedOn only for an administrator. A non-administrator raises an
        /// ApplicationException, which the last catch logs and rethrows. A bad logon or an invalid
        /// PAD file is turned into an ApplicationException with a readable message, and the message
        /// reaches the user through the worker's e.Error.
        /// </summary>
        private bool AttemptActAdminLogon(ActDatabaseCredentials actDatabaseCredentials)
        {
            bool retValue = false;
            try
            {
                LoggingManager.LogEvent("Attempting ACT! Logon", actDatabaseCredentials.ToString(), System.Diagnostics.TraceEventType.Information);
                ActFramework actFramework = new ActFramework();
                actFramework.LogOn(actDatabaseCredentials.Path, actDatabaseCredentials.Username, actDatabaseCredentials.Password);
                actDatabaseCredentials.Database = actFramework.CurrentDatabase;
                if (actFramework.CurrentUser.Role == actFramework.Roles.Role_Administrator)
                {

                    retValue = actFramework.IsLoggedOn;
                }
                else
                {
                    throw new ApplicationException("The specified ACT! User is not an Administrator of the selected ACT! Database.");
                }

                LoggingManager.LogEvent("Successful ACT! Logon", actDatabaseCredentials.ToString(), System.Diagnostics.TraceEventType.Information);
            }
            catch (Act.Framework.InvalidLogonException logonException)
            {
                LoggingManager.LogEvent("Error with ACT! Logon", logonException.ToString(), System.Diagnostics.TraceEventType.Error);
                throw new ApplicationException("The username/password is not correct for the selected ACT! Database.", logonException);
            }
            catch (Act.Framework.PADObjectException objectException)
            {
                LoggingManager.LogEvent("Error with ACT! Logon", objectException.ToString(), System.Diagnostics.TraceEventType.Error);
                throw new ApplicationException("The selected PAD file is not a valid ACT! Database PAD file.", objectException);
            }
            catch (ApplicationException ex)
            {
                LoggingManager.LogEvent("Error with ACT! Logon", ex.ToString(), System.Diagnostics.TraceEventType.Error);
                throw ex;
            }
            return retValue;
        }

        /// <summary>
        /// Logs on again and builds a list of the database's users, each tagged with the serial
        /// number and the database name. Only ApplicationException is caught here; other exceptions
        /// pass to the worker, which wraps them.
        /// </summary>
        private Users GetActUsers(string serialNumber, ActDatabaseCredentials actDatabaseCredentials, bool includeInactive)
        {
            Users actUsers = new Users();
            try
            {
                LoggingManager.LogEvent("Attempting to retrieve ACT! Users", actDatabaseCredentials.ToString(), System.Diagnostics.TraceEventType.Verbose);
                ActFramework actFramework = new ActFramework();
                actFramework.LogOn(actDatabaseCredentials.Path, actDatabaseCredentials.Username, actDatabaseCredentials.Password);
                Act.Framework.Users.User[] users = actFramework.Users.Users;
                foreach (Act.Framework.Users.User user in users)
                {
                    // Read-only users are always left out. Active users are always kept, and users
                    // with any other status are kept only when includeInactive is true. For
                    // example, with users that are Active, Inactive and ReadOnly and
                    // includeInactive false, only the Active one is returned.
                    if (user.Status != global::Act.Framework.Users.Status.ReadOnly)
                    {
                        if (user.Status == global::Act.Framework.Users.Status.Active || includeInactive)
                        {
                            User userRow = new User();
                            userRow.UserId = user.ID;
                            userRow.Name = user.UserLogOn;
                            userRow.Database = actDatabaseCredentials.Database;
                            userRow.LicenseId = serialNumber;

                            actUsers.Add(userRow);
                        }
                    }
                }
                actFramework.LogOff();
                LoggingManager.LogEvent("Successfully retrieved ACT! Users", "Count: " + actUsers.Count.ToString(), System.Diagnostics.TraceEventType.Verbose);
            }
            catch (ApplicationException ex)
            {
                LoggingManager.LogEvent("Error retrieving ACT! Users", ex.ToString(), System.Diagnostics.TraceEventType.Error);
                throw ex;
            }
            return actUsers;
        }

        /// <summary>
        /// Removes from actUsers each user already assigned to the serial, judged by ContainsUser.
        /// A user is removed only when its recorded database equals the current one, so an
        /// assignment made in another database does not hide a user here.
        /// </summary>
        private Users RemoveAssociatedUsersFromList(string serialNumber, ActDatabaseCredentials actDatabaseCredentials, Users actUsers)
        {
            Users unassignedActUsers = actUsers;

            List<DataRow> designerForWebUsers = CurrentLicenseDataSet.GetDesignerForWebUsersForLicense(serialNumber);
            User designerUser;
            foreach (DataRow designerForWebUser in designerForWebUsers)
            {
                designerUser = new User();
                // The stored user ID is read back as text and parsed into a Guid, so a row whose
                // text is not a Guid throws here.
                designerUser.UserId = new Guid(designerForWebUser[CurrentLicenseDataSet.user.userIdColumn.ColumnName].ToString());
                designerUser.Name = designerForWebUser[CurrentLicenseDataSet.user.nameColumn.ColumnName].ToString();
                designerUser.Database = designerForWebUser[CurrentLicenseDataSet.user.databaseColumn.ColumnName].ToString();
                designerUser.LicenseId = serialNumber;

                if (unassignedActUsers.ContainsUser(designerUser) && designerUser.Database == actDatabaseCredentials.Database)
                {
                    unassignedActUsers.RemoveUser(designerUser);
                }
            }
            return unassignedActUsers;
        }

        /// <summary>
        /// CancelAsync only sets CancellationPending; each DoWork handler has to check the flag
        /// itself. Both workers set WorkerSupportsCancellation in the designer, which CancelAsync
        /// requires.
        /// </summary>
        protected override void CancelBackgroundWorkers()
        {
            verifyActDatabaseBackgroundWorker.CancelAsync();
            retrieveActUsersBackgroundWorker.CancelAsync();
        }

        #endregion

        #region Background Worker Methods

        /// <summary>
        /// Shows the wait state and starts the retrieve worker. The checkbox and serial values are
        /// copied into a helper first, so DoWork does not read controls. If no serial is selected,
        /// SerialNumber is left unset.
        /// </summary>
        private void UpdateActUsers()
        {
            UpdateFormStatus("Retrieving ACT! Users from the specified ACT! Database. Please wait...");
            ShowWaitPanel(true);
            EnableAssociateUsersControls(false);

            ActUsersHelper actUserHelper = new ActUsersHelper();
            actUserHelper.ActDatabaseCredentials = actDatabaseCredentials;
            actUserHelper.IncludeInactive = IncludeInactiveUsersCheckbox.Checked;
            
            if (SerialNumberComboBox.Value != null)
            {
                actUserHelper.SerialNumber = SerialNumberComboBox.Value.ToString();
            }
            this.retrieveActUsersBackgroundWorker.RunWorkerAsync(actUserHelper);
        }

        #endregion

        #region Control Events

        /// <summary>
        /// The dialog result is not checked; the path is taken whenever FileName is non-empty.
        /// </summary>
        private void ActDatabaseButton_Click(object sender, EventArgs e)
        {
            this.selectActDatabaseDialog.ShowDialog();
            if (!string.IsNullOrEmpty(this.selectActDatabaseDialog.FileName))
            {
                this.actDatabaseCredentials.Path = selectActDatabaseDialog.FileName;
                this.ActDatabaseLabel.Text = this.actDatabaseCredentials.Path;
                this.ActUsernameTextbox.Focus();
            }
        }

        /// <summary>
        /// Cancellation is checked before the logon, and again after it before success is recorded.
        /// Any exception thrown here ends the work and arrives in RunWorkerCompleted as e.Error.
        /// </summary>
        private void verifyActDatabaseBackgroundWorker_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            if (!verifyActDatabaseBackgroundWorker.CancellationPending)
            {
                bool logonSucceeded = false;
                try
                {
                    if (!verifyActDatabaseBackgroundWorker.CancellationPending)
                    {
                        logonSucceeded = AttemptActAdminLogon((ActDatabaseCredentials)e.Argument);
                        if (!verifyActDatabaseBackgroundWorker.CancellationPending)
                        {
                            // The argument is the same shared credentials object, so this reads
                            // the path that was just checked. Both a file on disk and an
                            // administrator logon are required before the credentials are marked
                            // verified.
                            if (System.IO.File.Exists(actDatabaseCredentials.Path) && logonSucceeded != false)
                            {
                                (e.Argument as ActDatabaseCredentials).ConnectionVerified = true;
                                e.Result = e.Argument;
                            }
                            else
                            {
                                throw new ApplicationException("The ACT! Database does not exist. Please verify the file location and try again.");
                            }
                        }
                    }
                }
                catch (ApplicationException applicationException)
                {
                    throw applicationException;
                }
            }

            if (verifyActDatabaseBackgroundWorker.CancellationPending)
            {
                UpdateFormStatus("Cancelling ACT! Database verification. Please wait...");
            }
        }

        /// <summary>
        /// On error, shows the message and clears the wait state. On success, stores the verified
        /// credentials and moves the wizard on through NextButton_Click. The inputs are unlocked in
        /// every case.
        /// </summary>
        private void verifyActDatabaseBackgroundWorker_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                MessageBox.Show(this, "There is a problem verifying the ACT! Database. " + e.Error.Message, "Problem verifying ACT! Database", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                UpdateFormStatus(string.Empty);
                ShowWaitPanel(false);
            }
            else if (e.Result != null)
            {
                actDatabaseCredentials = (ActDatabaseCredentials)e.Result;
                NextButton_Click(sender, EventArgs.Empty);
            }

            EnableVerifyDatabaseControls(true);
        }

        /// <summary>
        /// Fetches the eligible users and removes those already assigned. Any failure is wrapped in
        /// one ApplicationException, so the completion handler shows a single message.
        /// </summary>
        private void retrieveActUsersBackgroundWorker_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e)
        {
            if (!this.retrieveActUsersBackgroundWorker.CancellationPending)
            {
                try
                {
                    ActUsersHelper actUserHelper = (ActUsersHelper)e.Argument;
                    Users actUsers = GetActUsers(actUserHelper.SerialNumber, actUserHelper.ActDatabaseCredentials, actUserHelper.IncludeInactive);
                    e.Result = RemoveAssociatedUsersFromList(actUserHelper.SerialNumber, actUserHelper.ActDatabaseCredentials, actUsers);
                }
                catch (Exception exception)
                {
                    throw new ApplicationException("The ACT! Users could not be retrieved from the selected ACT! Database.", exception);
                }
            }
        }

        /// <summary>
        /// On error, unassignedActUsers stays empty and the combo keeps its old data source, so the
        /// count test below locks adding. After the shared controls are unlocked, the user combo
        /// and the add button are locked again unless there are both users to add and free
        /// licenses.
        /// </summary>
        private void retrieveActUsersBackgroundWorker_RunWorkerCompleted(object sender, System.ComponentModel.RunWorkerCompletedEventArgs e)
        {
            Users unassignedActUsers = new Users();

            if (e.Error != null)
            {
                MessageBox.Show(this, "There is a problem retrieving the ACT! Users. " + e.Error.Message, "Problem retrieving ACT! Users", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else if (e.Result != null)
            {
                unassignedActUsers = (Users)e.Result;
                ActUsersComboBox.DataSource = unassignedActUsers;
            }

            UpdateFormStatus(string.Empty);
            ShowWaitPanel(false);
            EnableAssociateUsersControls(true);

            // Determine number of licenses remaining
            int unusedLicenses = 0;
            if (SerialNumberComboBox.Value != null)
            {
                // Example: a serial with 5 licenses and 5 users assigned gives 0, so even with 3
                // users available to add, the combo and the button stay disabled.
                unusedLicenses = CurrentLicenseDataSet.GetUnusedLicenses(SerialNumberComboBox.Value.ToString());
            }
            LicensesRemainingLabel.Text = unusedLicenses.ToString();

            if ((unassignedActUsers.Count > 0) && (unusedLicenses > 0))
            {
                ActUsersComboBox.Enabled = true;
                AssociateUsersButton.Enabled = true;
            }
            else
            {
                ActUsersComboBox.Enabled = false;
                AssociateUsersButton.Enabled = false;
            }
        }

        /// <summary>
        /// A new serial first filters the grid to that serial's users, then reloads the list of
        /// users that can still be added to it.
        /// </summary>
        private void SerialNumberComboBox_ValueChanged(object sender, EventArgs e)
        {
            CurrentLicenseDataSet.FilterDesignerUsersByLicense(SerialNumberComboBox.Value.ToString());
            UpdateActUsers();
        }

        /// <summary>
        /// Replaces the grid's own prompt with the form's prompt. A No answer cancels the delete. A
        /// Yes answer refreshes the user list and logs the removed names joined by commas; for
        /// example "A,B," is trimmed to "A,B".
        /// </summary>
        private void AssociateActUsersUltraGrid_BeforeRowsDeleted(object sender, Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs e)
        {
            e.DisplayPromptMsg = false;
            DialogResult promptResult = GetDeleteActUsersRowPrompt();
            if (promptResult == DialogResult.Yes)
            {
                e.Cancel = false;
                this.UpdateActUsers();

                string actUserNames = string.Empty;
                foreach (Infragistics.Win.UltraWinGrid.UltraGridRow row in e.Rows)
                {
                    actUserNames += row.Cells[CurrentLicenseDataSet.user.nameColumn.ColumnName].Value.ToString() + ",";
                }
                if (actUserNames.EndsWith(","))
                {
                    actUserNames = actUserNames.TrimEnd(char.Parse(","));
                }
                LoggingManager.LogEvent("Removing ACT! User(s) from Associate Users Form", "ACT! User(s) - " + actUserNames, System.Diagnostics.TraceEventType.Information);
            }
            else
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Only the Remove button column deletes the row, which raises BeforeRowsDeleted and so
        /// goes through the prompt.
        /// </summary>
        private void AssociateActUsersUltraGrid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            if (e.Cell.Column.Key == "DeleteUserColumn")
            {
                e.Cell.Row.Delete();
            }
        }

        /// <summary>
        /// Adds the selected user to the chosen serial in the dataset, then reloads the list so
        /// that user drops out and the remaining-licenses count is updated. Only
        /// ApplicationException is shown to the user.
        /// </summary>
        private void AssociateUsersButton_Click(object sender, EventArgs e)
        {
            try
            {
                User selectedUser = (User)ActUsersComboBox.SelectedItem;
                LoggingManager.LogEvent("Attempting to add ACT! User to Serial Number", "User: " + selectedUser.Name + ", Serial Number: " + SerialNumberComboBox.Value.ToString(), System.Diagnostics.TraceEventType.Information);
                CurrentLicenseDataSet.AddUser(SerialNumberComboBox.Value.ToString(), actDatabaseCredentials.Database, selectedUser.Name, selectedUser.UserId.ToString());
                LoggingManager.LogEvent("Success adding ACT! User", "User: " + selectedUser.Name + ", Serial Number: " + SerialNumberComboBox.Value.ToString(), System.Diagnostics.TraceEventType.Information);
                UpdateActUsers();
            }
            catch (ApplicationException aex)
            {
                LoggingManager.LogEvent("Error adding ACT! User", aex.ToString(), System.Diagnostics.TraceEventType.Error);
                MessageBox.Show(this, aex.Message, "Error Associating ACT! User", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Goes back to the first tab so the user can associate users from another database.
        /// </summary>
        private void AssociateUsersNextStepButton_Click(object sender, EventArgs e)
        {
            tabControl.SelectedTab = tabControl.Tabs[0];
        }

        private void ViewCurrentAssignmentsNextStepButton_Click(object sender, EventArgs e)
        {
            SetNextStep(Enums.Tasks.ViewCurrentAssignments);
        }

        #endregion

        /// <summary>
        /// Reloads the list so that users who are not active are included or left out to match the
        /// checkbox.
        /// </summary>
        private void IncludeInactiveUsersCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            UpdateActUsers();
        }
     }
}
