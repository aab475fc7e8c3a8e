using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using WelvoVia.Licensing;
using WelvoVia.DesignerForWeb.LicenseManager.Enums;
using WelvoVia.DesignerForWeb.LicenseManager.Properties;

using WelvoVia.Logging;



namespace WelvoVia.DesignerForWeb.LicenseManager
{
    /// <summary>
    /// Form that allows the user to view current license assignments for Act! Premium Web Site Designer
    /// </summary>
    public partial class ViewCurrentAssignmentsForm : WizardFormBase
    {
        #region Constructor

        /// <summary>
        /// Creates and initializes a member of the <see cref="ViewCurrentAssignmentsForm"/> class.
        /// </summary>
        public ViewCurrentAssignmentsForm() :
            base(Tasks.ViewCurrentAssignments, true)
        {
            // Required for Windows Form Designer support
            InitializeComponent();
        }

        #endregion

        #region Overrides

        /// <summary>
        /// Prepares the next tab to be shown.
        /// </summary>
        /// <param name="tab"></param>
        protected override void PrepareTab(UltraTab tab)
        {
            // Tabs are matched through each page control's Tab, so renaming the tab text does not
            // affect routing.
            if (tab.Equals(CurrentAssignmentsTabPage.Tab))
            {
                this.PrepareCurrentAssignments();
            }
            else if (tab.Equals(NextStepsTabPage.Tab))
            {
                this.PrepareNextSteps();
            }
        } // PrepareTab

        /// <summary>
        /// Processes the next tab to be shown.
        /// </summary>
        /// <param name="tab"></param>
        protected override bool ProcessTab(UltraTab tab)
        {
            // Starts false, so a tab that matches neither page stops the wizard from advancing.
            bool continueToNextTab = false;
            if (tab.Equals(CurrentAssignmentsTabPage.Tab))
            {
                continueToNextTab = this.ProcessCurrentAssignments();
            }
            else if (tab.Equals(NextStepsTabPage.Tab))
            {
                continueToNextTab = this.ProcessNextSteps();
            }

            return continueToNextTab;
        } // ProcessTab

        #endregion Overrides

        #region Public Interface

        #region Initialize

        /// <summary>
        /// Initializes the current assignments tab of the <see cref="ViewCurrentAssignmentsForm"/>.
        /// </summary>
        public void PrepareCurrentAssignments()
        {
            this.InstructionsLabel.Text = Resources.ViewCurrentAssignmentsInstructions_ViewCurrentAssignments;
            // This replaces the designer's BindingSource with the license table itself. The grid's
            // band keys ("license", "FK_license_user") must still match the table and relation
            // names, or the designer column captions, hidden flags and Remove buttons no longer
            // apply.
            this.CurrentAssignmentsUltraGrid.DataSource = this.CurrentLicenseDataSet.license;
        }

        #endregion
        
        #region Process

        private bool ProcessCurrentAssignments()
        {
            bool continueToNextTab = true;

            // Grid deletions are written to the license file only here, when the wizard moves off
            // this tab. The method always returns true, so a save never blocks navigation unless
            // SaveLicenseFile throws.
            this.SaveLicenseFile();

            return continueToNextTab;
        } // ProcessCurrentAssignments


        #endregion

        #endregion Public Interface

        #region Private Methods

        #region NextSteps

        private void PrepareNextSteps()
        {
            this.InstructionsLabel.Text = Resources.ViewCurrentAssignmentsInstructions_NextSteps;
            this.NextStepAddSerialNumbersDescriptionLabel.Text = Resources.AddSerialNumbersDescription_NextStep;
            this.NextStepAddUsersDescriptionLabel.Text = Resources.AssociateUsersDescription_NextStep;
            this.ExportToExcelLabel.Text = Resources.ExportToExcelDescription;

            // The Associate Users step is enabled only when the data set reports that Designer for
            // Web licenses can be added. Otherwise the button and its description are greyed out,
            // and the admin can only add serial numbers.
            bool hasSerialNumberAssignments = Program.LicenseFileManager.LicenseDataSet.CanAddDesignerForWebLicenses;

            this.NextStepAddUsersDescriptionLabel.Enabled = hasSerialNumberAssignments;
            this.AssociateUsersButton.Enabled = hasSerialNumberAssignments;
        } // PrepareNextSteps

        private bool ProcessNextSteps()
        {
            // This tab has no validation, so it always lets the wizard continue.
            bool continueNextStep = true;

            return continueNextStep;
        } // ProcessNextSteps

        #endregion
        
        #region Event Handlers

        private void AddSerialNumberNextStepButton_Click(object sender, EventArgs e)
        {
            // Hands the wizard over to the Add Serial Numbers task instead of moving to another
            // tab of this form.
            this.SetNextStep(Tasks.AddSerialNumbers);
        } // AddSerialNumberNextStepButton_Click

        private void AssociateUsersButton_Click(object sender, EventArgs e)
        {
            // Reachable only when PrepareNextSteps enabled the button.
            this.SetNextStep(Tasks.AssociateUsers);
        } // AssociateUsersButton_Click

        #endregion Event Handlers

        #region Grid Event Handlers

        /// <summary>
        /// The grid's own delete prompt is turned off so that only the custom serial-number/user
        /// prompt is shown. The grid still allows deletes (AllowDelete is True), so a keyboard
        /// Delete also ends up here.
        /// </summary>
        private void CurrentAssignmentsUltraGrid_BeforeRowsDeleted(object sender, BeforeRowsDeletedEventArgs e)
        {
            //Set the value of DisplayPromptMsg to false so that the Grid will not prompt the user with
            //the delete rows dialog box.
            e.DisplayPromptMsg = false;
            
            //Show a message box asking the user if the serial numbers are to be deleted.
            DialogResult dialogResult = GetDeleteSerialNumberOrLicenseRowPrompt();

            //If the user clicked yes, set the cancel property to false so the rows get deleted.
            if (dialogResult == DialogResult.Yes)
            {
                // Leaving Cancel false lets the grid remove the rows from the bound license data
                // set. That change is only held in memory until SaveLicenseFile runs.
                e.Cancel = false;
                
                //Declare variable to hold the ACT! users to be deleted.
                string userNamesToDelete = string.Empty;
                
                //Declare variable to hold the Designer For Web Serial Number(s) to be deleted.
                string serialNumbersToDelete = string.Empty;

                //Get the names of the users and Serial Numbers to be deleted.
                foreach (UltraGridRow row in e.Rows)
                {
                    if (row.Band.Key == CurrentLicenseDataSet.user.TableName && row.Cells.HasCell(CurrentLicenseDataSet.user.nameColumn.ColumnName))
                    {
                        userNamesToDelete = userNamesToDelete + row.Cells[CurrentLicenseDataSet.user.nameColumn.ColumnName].Value.ToString() + ",";
                    }
                    // Each selected row adds its value followed by a comma, and the trailing comma
                    // is trimmed after the loop. For example, serials A and B build "A,B," and are
                    // logged as "A,B".
                    if (row.Band.Key == CurrentLicenseDataSet.license.TableName && row.Cells.HasCell(CurrentLicenseDataSet.license.licenseIdColumn.ColumnName))
                    {
                        serialNumbersToDelete = serialNumbersToDelete + row.Cells[CurrentLicenseDataSet.license.licenseIdColumn.ColumnName].Value.ToString() + ",";
                    }
                }

                //Trim the trailing comma, if any from userNamesToDelete.
                if (userNamesToDelete.EndsWith(","))
                    userNamesToDelete = userNamesToDelete.TrimEnd(char.Parse(","));

                //Trim the trailing comma, if any from serialNumbersToDelete.
                if (serialNumbersToDelete.EndsWith(","))
                    serialNumbersToDelete = serialNumbersToDelete.TrimEnd(char.Parse(","));

                //Log the User and Serial Number(s) to be deleted.
                LoggingManager.LogEvent("Removing ACT! User(s) and/or Serial Number(s) from View Current Settings form", "Serial Number(s) - " + serialNumbersToDelete + "; ACT! User(s) - " + userNamesToDelete, TraceEventType.Information);
            }
            else
                e.Cancel = true;
        } // CurrentAssignmentsUltraGrid_BeforeRowsDeleted

        private void CurrentAssignmentsUltraGrid_ClickCellButton(object sender, CellEventArgs e)
        {
            if (e.Cell.Column.Key == "DeleteSerialNumberColumn")
            {
                // Row.Delete raises BeforeRowsDeleted, so the Yes/No confirmation and logging
                // happen in that handler. Deleting a row here without going through the grid would
                // skip both.
                e.Cell.Row.Delete();
            }
            else if (e.Cell.Column.Key == "DeleteUserColumn")
            {
                e.Cell.Row.Delete();
            }
        } // CurrentAssignmentsUltraGrid_ClickCellButton

        #endregion Grid Event Handlers

        #region Excel Export

        /// <summary>
        /// Exports the data to Microsoft Excel.
        /// </summary>
        public void ExportToExcelButton_Click(object sender, EventArgs e)
        {
            // Display the save file dialog to the user
            DialogResult dialogResult = this.saveExcelFileDialog.ShowDialog(this);

            // If the user hit OK and provided a file name
            if (dialogResult == DialogResult.OK && this.saveExcelFileDialog.FileName != string.Empty)
            {
                // This outer try covers both the export and the question about opening the file.
                // The inner try keeps a failure to launch the file from being reported as a failed
                // export.
                try
                {
                    // Record the attempt to export to Excel
                    Program.LoggingManager.LogEvent("Attempting to export Excel file", "File path: " + this.saveExcelFileDialog.FileName, TraceEventType.Information);

                    // The export writes the grid, not the data set, so the output follows the
                    // grid's bands and layout. The target path is the one chosen in the save
                    // dialog, which defaults to an .xls name.
                    this.CurrentAssignmentGridExcelExporter.Export(this.CurrentAssignmentsUltraGrid, this.saveExcelFileDialog.FileName);

                    // Record the success
                    Program.LoggingManager.LogEvent("Success: Excel file successfully exported", "File path: " + this.saveExcelFileDialog.FileName, TraceEventType.Information);

                    // Ask the user if they want to open the excel file
                    DialogResult result = MessageBox.Show(this, "The Serial Number assignments were successfully exported to Microsoft Excel. " + Environment.NewLine + Environment.NewLine + "Would you like to view the spreadsheet now?",
                                                          "View spreadsheet?", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);

                    // If the user wants to launch the excel file
                    if (result == DialogResult.Yes)
                    {
                        // Process.Start opens the file with whatever program the shell associates
                        // with .xls. If no program is registered, it throws and the user sees the
                        // launch error below.
                        try
                        {
                            // Record the attempt to launch excel
                            Program.LoggingManager.LogEvent("Attempting to launch Excel file", "File path: " + this.saveExcelFileDialog.FileName, TraceEventType.Information);

                            // Launch excel
                            Process.Start(this.saveExcelFileDialog.FileName);
                        }
                        catch (Exception exception)
                        {
                            // The user is told first and the full exception is logged afterwards.
                            // Only exception.Message is shown in the dialog.
                            MessageBox.Show(this, "Microsoft Excel could not be opened. " + exception.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

                            // If there was a failure opening the file, record it 
                            Program.LoggingManager.LogEvent("Failure: Excel file could not be launched", "File path: " + this.saveExcelFileDialog.FileName + ", Exception: " + exception.ToString(), TraceEventType.Error);
                        }
                    }
                }
                catch (Exception exception)
                {
                    // Any exception from the export, including a locked or read-only target file,
                    // lands here. Nothing is written to the log as a success in that case.
                    MessageBox.Show(this, "There was a problem exporting the Serial Number assignments to Microsoft Excel. " + exception.Message, "Problem exporting to Microsoft Excel", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

                    // If there was a failure exporting to Excel, record it
                    Program.LoggingManager.LogEvent("Failure: Excel file could not be exported", "File path: " + this.saveExcelFileDialog.FileName + ", Exception: " + exception.ToString(), TraceEventType.Error);
                }
            }
        } // ExportToExcelButton_Click

        #endregion
        
        #endregion // Private Methods

    } // ViewCurrentAssignmentsForm
} // WelvoVia.DesignerForWeb.LicenseManager
