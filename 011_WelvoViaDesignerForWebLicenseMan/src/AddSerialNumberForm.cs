/*
 * Registers product serial numbers: the user types a number, a background worker sends it to a
 * remote activation web service, and a validated response becomes a new row in the current license
 * data set shown in the grid. The PrepareTab and ProcessTab overrides send each of the two tab
 * pages, entry and next steps, to its own prepare and process methods. The button click, or Enter
 * in the text box, disables the inputs and starts the worker. DoWork turns every failure into an
 * exception, and RunWorkerCompleted runs on the UI thread to add the row or show the error, then
 * re-enables the inputs. Grid rows are removed only after a confirmation prompt, and processing
 * the entry page saves the license file.
 */
namespace WelvoVia.DesignerForWeb.LicenseManager {
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.Windows.Forms;

    using Enums;
    
    using Infragistics.Win;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinTabControl;
    
    using WelvoVia.DesignerForWeb.LicenseManager.Enums;
    using WelvoVia.DesignerForWeb.LicenseManager.Properties;
    using WelvoVia.Logging;
    
    /// <summary>
    /// This form is used to register Serial Numbers for the WelvoVia products
    /// </summary>
    public class AddSerialNumberForm : WizardFormBase {
        
        #region Fields
        
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Runs the activation call off the UI thread so the form stays responsive while the
        /// service is contacted.
        /// </summary>
        private System.ComponentModel.BackgroundWorker addSerialNumberBackgroundWorker;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl AddSerialNumberTabPage;
        private Infragistics.Win.UltraWinGrid.UltraGrid SerialNumberUltraGrid;
        private System.Windows.Forms.Button AddSerialNumberButton;
        private System.Windows.Forms.TextBox SerialNumberTextBox;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl NextStepsTabPage;
        /// <summary>
        /// The designer binds this to the data set type with DataMember "license".
        /// PrepareAddSerialNumber later points it at the live license table of
        /// CurrentLicenseDataSet.
        /// </summary>
        private System.Windows.Forms.BindingSource licenseBindingSource;
        private Infragistics.Win.Misc.UltraLabel NextStepAddSerialNumbersDescriptionLabel;
        private Infragistics.Win.Misc.UltraLabel NextStepAddUsersDescriptionLabel;
        private System.Windows.Forms.Button AddSerialNumberNextStepButton;
        private System.Windows.Forms.Button AssociateUsersButton;
        private System.Windows.Forms.Button GetHelpButton;
        private Infragistics.Win.Misc.UltraLabel NextStepGetHelpLabel;
        /// <summary>
        /// Holds the form's AcceptButton while the serial number box has focus, so that Enter there
        /// registers the number instead of pressing the wizard's default button. It is put back on
        /// Leave.
        /// </summary>
        private System.Windows.Forms.IButtonControl _defaultAcceptButton;
        
        #endregion
        
        #region Constructors
        
        /// <summary>
        /// Initializes a new instance of the <see cref="AddSerialNumberForm"/> class.
        /// </summary>
        public AddSerialNumberForm() 
            : base(Tasks.AddSerialNumbers) {
            // Builds the controls, adds both tab pages to the inherited tabControl and wires every
            // event handler used below.
            InitializeComponent();
        }
        
        #endregion
        
        #region Designer
        
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            // components owns container-managed items such as the binding source. It stays null if
            // InitializeComponent never ran.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinTabControl.UltraTab addSerialNumberTab = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab nextStepsTab = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.Appearance gridAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand licenseBand = new Infragistics.Win.UltraWinGrid.UltraGridBand("license", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn licenseIdColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("licenseId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn countColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("count");
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataSourceTypeColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("dataSourceType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn expiresColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("expires");
            Infragistics.Win.UltraWinGrid.UltraGridColumn productIdColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("productId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn userCountColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("userCount");
            Infragistics.Win.UltraWinGrid.UltraGridColumn licenseUserRelationColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FK_license_user");
            Infragistics.Win.UltraWinGrid.UltraGridColumn deleteSerialNumberColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeleteSerialNumberColumn", 0);
            Infragistics.Win.UltraWinGrid.UltraGridBand userBand = new Infragistics.Win.UltraWinGrid.UltraGridBand("FK_license_user", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn userIdColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("userId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn userNameColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn userDatabaseColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("database");
            Infragistics.Win.UltraWinGrid.UltraGridColumn userUrlColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("url");
            Infragistics.Win.UltraWinGrid.UltraGridColumn userLicenseIdColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("licenseId");
            Infragistics.Win.Appearance groupByBoxAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance groupByBandLabelAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance groupByPromptAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance activeCellAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance activeRowAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance cardAreaAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance cellAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance groupByRowAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance headerAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance rowAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance templateAddRowAppearance = new Infragistics.Win.Appearance();
            this.AddSerialNumberTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.SerialNumberUltraGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.licenseBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.AddSerialNumberButton = new System.Windows.Forms.Button();
            this.SerialNumberTextBox = new System.Windows.Forms.TextBox();
            this.NextStepsTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.GetHelpButton = new System.Windows.Forms.Button();
            this.NextStepGetHelpLabel = new Infragistics.Win.Misc.UltraLabel();
            this.AssociateUsersButton = new System.Windows.Forms.Button();
            this.NextStepAddUsersDescriptionLabel = new Infragistics.Win.Misc.UltraLabel();
            this.NextStepAddSerialNumbersDescriptionLabel = new Infragistics.Win.Misc.UltraLabel();
            this.AddSerialNumberNextStepButton = new System.Windows.Forms.Button();
            this.addSerialNumberBackgroundWorker = new System.ComponentModel.BackgroundWorker();
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.tabControl.SuspendLayout();
            this.AddSerialNumberTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SerialNumberUltraGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.licenseBindingSource)).BeginInit();
            this.NextStepsTabPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.AddSerialNumberTabPage);
            this.tabControl.Controls.Add(this.NextStepsTabPage);
            this.tabControl.TabPageMargins.ForceSerialization = true;
            addSerialNumberTab.TabPage = this.AddSerialNumberTabPage;
            addSerialNumberTab.Text = "AddSerialNumber";
            nextStepsTab.TabPage = this.NextStepsTabPage;
            nextStepsTab.Text = "NextSteps";
            this.tabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
                addSerialNumberTab,
                nextStepsTab});
            this.tabControl.Controls.SetChildIndex(this.NextStepsTabPage, 0);
            this.tabControl.Controls.SetChildIndex(this.AddSerialNumberTabPage, 0);
            // 
            // AddSerialNumberTabPage
            // 
            this.AddSerialNumberTabPage.Controls.Add(this.SerialNumberUltraGrid);
            this.AddSerialNumberTabPage.Controls.Add(this.AddSerialNumberButton);
            this.AddSerialNumberTabPage.Controls.Add(this.SerialNumberTextBox);
            this.AddSerialNumberTabPage.Location = new System.Drawing.Point(-10000, -10000);
            this.AddSerialNumberTabPage.Name = "AddSerialNumberTabPage";
            this.AddSerialNumberTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // SerialNumberUltraGrid
            // 
            this.SerialNumberUltraGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.SerialNumberUltraGrid.DataSource = this.licenseBindingSource;
            gridAppearance.BackColor = System.Drawing.SystemColors.Window;
            gridAppearance.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.SerialNumberUltraGrid.DisplayLayout.Appearance = gridAppearance;
            licenseIdColumn.AutoEdit = false;
            licenseIdColumn.Header.Caption = "Registered Serial Number";
            licenseIdColumn.Header.ToolTipText = "Registered Serial Number of WelvoVia Designer License";
            licenseIdColumn.Header.VisiblePosition = 0;
            licenseIdColumn.Width = 160;
            countColumn.AutoEdit = false;
            countColumn.Header.Caption = "Number of Licenses";
            countColumn.Header.ToolTipText = "Number of Licenses allowed with the current WelvoVia Designer Serial Number";
            countColumn.Header.VisiblePosition = 1;
            dataSourceTypeColumn.Header.VisiblePosition = 2;
            dataSourceTypeColumn.Hidden = true;
            expiresColumn.Header.VisiblePosition = 3;
            expiresColumn.Hidden = true;
            productIdColumn.AutoEdit = false;
            productIdColumn.Header.VisiblePosition = 4;
            productIdColumn.Hidden = true;
            userCountColumn.Header.Caption = "Licenses Used";
            userCountColumn.Header.ToolTipText = "Number of ACT! Users currently associated with this Serial Number";
            userCountColumn.Header.VisiblePosition = 5;
            licenseUserRelationColumn.Header.VisiblePosition = 6;
            deleteSerialNumberColumn.AutoEdit = false;
            deleteSerialNumberColumn.ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always;
            deleteSerialNumberColumn.Header.Caption = "";
            deleteSerialNumberColumn.Header.ToolTipText = "Remove the selected Serial Number";
            deleteSerialNumberColumn.Header.VisiblePosition = 7;
            deleteSerialNumberColumn.NullText = "Remove";
            deleteSerialNumberColumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            deleteSerialNumberColumn.Width = 55;
            licenseBand.Columns.AddRange(new object[] {
                licenseIdColumn,
                countColumn,
                dataSourceTypeColumn,
                expiresColumn,
                productIdColumn,
                userCountColumn,
                licenseUserRelationColumn,
                deleteSerialNumberColumn});
            userIdColumn.Header.VisiblePosition = 0;
            userNameColumn.Header.VisiblePosition = 1;
            userDatabaseColumn.Header.VisiblePosition = 2;
            userUrlColumn.Header.VisiblePosition = 3;
            userLicenseIdColumn.Header.VisiblePosition = 4;
            userBand.Columns.AddRange(new object[] {
                userIdColumn,
                userNameColumn,
                userDatabaseColumn,
                userUrlColumn,
                userLicenseIdColumn});
            this.SerialNumberUltraGrid.DisplayLayout.BandsSerializer.Add(licenseBand);
            this.SerialNumberUltraGrid.DisplayLayout.BandsSerializer.Add(userBand);
            this.SerialNumberUltraGrid.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.SerialNumberUltraGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            groupByBoxAppearance.BackColor = System.Drawing.SystemColors.ActiveBorder;
            groupByBoxAppearance.BackColor2 = System.Drawing.SystemColors.ControlDark;
            groupByBoxAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            groupByBoxAppearance.BorderColor = System.Drawing.SystemColors.Window;
            this.SerialNumberUltraGrid.DisplayLayout.GroupByBox.Appearance = groupByBoxAppearance;
            groupByBandLabelAppearance.ForeColor = System.Drawing.SystemColors.GrayText;
            this.SerialNumberUltraGrid.DisplayLayout.GroupByBox.BandLabelAppearance = groupByBandLabelAppearance;
            this.SerialNumberUltraGrid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            groupByPromptAppearance.BackColor = System.Drawing.SystemColors.ControlLightLight;
            groupByPromptAppearance.BackColor2 = System.Drawing.SystemColors.Control;
            groupByPromptAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            groupByPromptAppearance.ForeColor = System.Drawing.SystemColors.GrayText;
            this.SerialNumberUltraGrid.DisplayLayout.GroupByBox.PromptAppearance = groupByPromptAppearance;
            this.SerialNumberUltraGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.SerialNumberUltraGrid.DisplayLayout.MaxRowScrollRegions = 1;
            activeCellAppearance.BackColor = System.Drawing.SystemColors.Window;
            activeCellAppearance.ForeColor = System.Drawing.SystemColors.ControlText;
            this.SerialNumberUltraGrid.DisplayLayout.Override.ActiveCellAppearance = activeCellAppearance;
            activeRowAppearance.BackColor = System.Drawing.SystemColors.Highlight;
            activeRowAppearance.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.SerialNumberUltraGrid.DisplayLayout.Override.ActiveRowAppearance = activeRowAppearance;
            this.SerialNumberUltraGrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.SerialNumberUltraGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.SerialNumberUltraGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            this.SerialNumberUltraGrid.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.SerialNumberUltraGrid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.SerialNumberUltraGrid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.SerialNumberUltraGrid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            cardAreaAppearance.BackColor = System.Drawing.SystemColors.Window;
            this.SerialNumberUltraGrid.DisplayLayout.Override.CardAreaAppearance = cardAreaAppearance;
            cellAppearance.BorderColor = System.Drawing.Color.Silver;
            cellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.SerialNumberUltraGrid.DisplayLayout.Override.CellAppearance = cellAppearance;
            this.SerialNumberUltraGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.SerialNumberUltraGrid.DisplayLayout.Override.CellPadding = 0;
            groupByRowAppearance.BackColor = System.Drawing.SystemColors.Control;
            groupByRowAppearance.BackColor2 = System.Drawing.SystemColors.ControlDark;
            groupByRowAppearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            groupByRowAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            groupByRowAppearance.BorderColor = System.Drawing.SystemColors.Window;
            this.SerialNumberUltraGrid.DisplayLayout.Override.GroupByRowAppearance = groupByRowAppearance;
            headerAppearance.TextHAlignAsString = "Left";
            this.SerialNumberUltraGrid.DisplayLayout.Override.HeaderAppearance = headerAppearance;
            this.SerialNumberUltraGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.SerialNumberUltraGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            rowAppearance.BackColor = System.Drawing.SystemColors.Window;
            rowAppearance.BorderColor = System.Drawing.Color.Silver;
            this.SerialNumberUltraGrid.DisplayLayout.Override.RowAppearance = rowAppearance;
            this.SerialNumberUltraGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.SerialNumberUltraGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.SerialNumberUltraGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            templateAddRowAppearance.BackColor = System.Drawing.SystemColors.ControlLight;
            this.SerialNumberUltraGrid.DisplayLayout.Override.TemplateAddRowAppearance = templateAddRowAppearance;
            this.SerialNumberUltraGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.SerialNumberUltraGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.SerialNumberUltraGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.SerialNumberUltraGrid.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SerialNumberUltraGrid.Location = new System.Drawing.Point(3, 38);
            this.SerialNumberUltraGrid.Name = "SerialNumberUltraGrid";
            this.SerialNumberUltraGrid.Size = new System.Drawing.Size(590, 202);
            this.SerialNumberUltraGrid.TabIndex = 2;
            this.SerialNumberUltraGrid.Text = "ultraGrid2";
            this.SerialNumberUltraGrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.SerialNumberUltraGrid_ClickCellButton);
            this.SerialNumberUltraGrid.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this.SerialNumberUltraGrid_BeforeRowsDeleted);
            // 
            // licenseBindingSource
            // 
            this.licenseBindingSource.DataMember = "license";
            this.licenseBindingSource.DataSource = typeof(WelvoVia.Licensing.LicenseDataSet);
            // 
            // AddSerialNumberButton
            // 
            this.AddSerialNumberButton.Location = new System.Drawing.Point(205, 9);
            this.AddSerialNumberButton.Name = "AddSerialNumberButton";
            this.AddSerialNumberButton.Size = new System.Drawing.Size(136, 23);
            this.AddSerialNumberButton.TabIndex = 1;
            this.AddSerialNumberButton.Text = "Register Serial Number";
            this.AddSerialNumberButton.UseVisualStyleBackColor = true;
            this.AddSerialNumberButton.Click += new System.EventHandler(this.AddSerialNumberButton_Click);
            // 
            // SerialNumberTextBox
            // 
            this.SerialNumberTextBox.Location = new System.Drawing.Point(3, 11);
            this.SerialNumberTextBox.Name = "SerialNumberTextBox";
            this.SerialNumberTextBox.Size = new System.Drawing.Size(196, 20);
            this.SerialNumberTextBox.TabIndex = 0;
            this.SerialNumberTextBox.Leave += new System.EventHandler(this.SerialNumberTextBox_Leave);
            this.SerialNumberTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.SerialNumberTextBox_KeyPress);
            this.SerialNumberTextBox.Enter += new System.EventHandler(this.SerialNumberTextBox_Enter);
            // 
            // NextStepsTabPage
            // 
            this.NextStepsTabPage.Controls.Add(this.GetHelpButton);
            this.NextStepsTabPage.Controls.Add(this.NextStepGetHelpLabel);
            this.NextStepsTabPage.Controls.Add(this.AssociateUsersButton);
            this.NextStepsTabPage.Controls.Add(this.NextStepAddUsersDescriptionLabel);
            this.NextStepsTabPage.Controls.Add(this.NextStepAddSerialNumbersDescriptionLabel);
            this.NextStepsTabPage.Controls.Add(this.AddSerialNumberNextStepButton);
            this.NextStepsTabPage.Location = new System.Drawing.Point(0, 0);
            this.NextStepsTabPage.Name = "NextStepsTabPage";
            this.NextStepsTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // GetHelpButton
            // 
            this.GetHelpButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.GetHelpButton.Image = Resources.help;
            this.GetHelpButton.Location = new System.Drawing.Point(3, 179);
            this.GetHelpButton.Name = "GetHelpButton";
            this.GetHelpButton.Size = new System.Drawing.Size(58, 58);
            this.GetHelpButton.TabIndex = 2;
            this.GetHelpButton.UseVisualStyleBackColor = true;
            this.GetHelpButton.Click += new System.EventHandler(this.GetHelpButton_Click);
            // 
            // NextStepGetHelpLabel
            // 
            this.NextStepGetHelpLabel.Location = new System.Drawing.Point(67, 179);
            this.NextStepGetHelpLabel.Name = "NextStepGetHelpLabel";
            this.NextStepGetHelpLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepGetHelpLabel.TabIndex = 9;
            // 
            // AssociateUsersButton
            // 
            this.AssociateUsersButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.AssociateUsersButton.Image = Resources.Users;
            this.AssociateUsersButton.Location = new System.Drawing.Point(3, 95);
            this.AssociateUsersButton.Name = "AssociateUsersButton";
            this.AssociateUsersButton.Size = new System.Drawing.Size(58, 58);
            this.AssociateUsersButton.TabIndex = 1;
            this.AssociateUsersButton.UseVisualStyleBackColor = true;
            this.AssociateUsersButton.Click += new System.EventHandler(this.AssociateUsersButton_Click);
            // 
            // NextStepAddUsersDescriptionLabel
            // 
            this.NextStepAddUsersDescriptionLabel.Location = new System.Drawing.Point(67, 95);
            this.NextStepAddUsersDescriptionLabel.Name = "NextStepAddUsersDescriptionLabel";
            this.NextStepAddUsersDescriptionLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepAddUsersDescriptionLabel.TabIndex = 7;
            // 
            // NextStepAddSerialNumbersDescriptionLabel
            // 
            this.NextStepAddSerialNumbersDescriptionLabel.Location = new System.Drawing.Point(67, 11);
            this.NextStepAddSerialNumbersDescriptionLabel.Name = "NextStepAddSerialNumbersDescriptionLabel";
            this.NextStepAddSerialNumbersDescriptionLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepAddSerialNumbersDescriptionLabel.TabIndex = 5;
            // 
            // AddSerialNumberNextStepButton
            // 
            this.AddSerialNumberNextStepButton.Image = Resources.SecurityLock;
            this.AddSerialNumberNextStepButton.Location = new System.Drawing.Point(3, 11);
            this.AddSerialNumberNextStepButton.Name = "AddSerialNumberNextStepButton";
            this.AddSerialNumberNextStepButton.Size = new System.Drawing.Size(58, 58);
            this.AddSerialNumberNextStepButton.TabIndex = 0;
            this.AddSerialNumberNextStepButton.UseVisualStyleBackColor = true;
            this.AddSerialNumberNextStepButton.Click += new System.EventHandler(this.AddSerialNumberNextStepButton_Click);
            // 
            // addSerialNumberBackgroundWorker
            // 
            this.addSerialNumberBackgroundWorker.WorkerSupportsCancellation = true;
            this.addSerialNumberBackgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.addSerialNumberBackgroundWorker_DoWork);
            this.addSerialNumberBackgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.addSerialNumberBackgroundWorker_RunWorkerCompleted);
            // 
            // AddSerialNumberForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(620, 400);
            this.Name = "AddSerialNumberForm";
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.tabControl.ResumeLayout(false);
            this.AddSerialNumberTabPage.ResumeLayout(false);
            this.AddSerialNumberTabPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SerialNumberUltraGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.licenseBindingSource)).EndInit();
            this.NextStepsTabPage.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        
        #endregion
        
        #region Methods
        
        /// <summary>
        /// Abstract implementation of preparing a TabPage
        /// </summary>
        /// <param name="tab"></param>
        protected override void PrepareTab(UltraTab tab) {
            
            // Each page's Tab is compared with the tab passed in. A tab that matches neither page
            // is ignored.
            if (tab.Equals(AddSerialNumberTabPage.Tab)) {
                this.PrepareAddSerialNumber();
            } 
            else if (tab.Equals(NextStepsTabPage.Tab)) {
                this.PrepareNextSteps();
            }
        }
        
        /// <summary>
        /// Abstract implementation for finalizing a TabPage
        /// </summary>
        /// <param name="tab"></param>
        protected override Boolean ProcessTab(UltraTab tab) {
            
            // Starts false so that a tab matching neither page reports failure.
            Boolean processTabSuccessful = false;
            if (tab.Equals(AddSerialNumberTabPage.Tab)) {
                processTabSuccessful = this.ProcessAddSerialNumber();
            }
            else if (tab.Equals(NextStepsTabPage.Tab)) {
                processTabSuccessful = this.ProcessNextSteps();
            }
             
            return processTabSuccessful;
        }
        
        #region AddSerialNumber
        
        /// <summary>
        /// Prepares the add serial number tab.
        /// </summary>
        private void PrepareAddSerialNumber() {
            
            // Runs each time the page is prepared, so the box is cleared and the grid is rebound
            // to whatever the current data set holds at that moment.
            this.InstructionsLabel.Text = Resources.AddSerialNumbersInstructions_AddSerialNumbers;
            this.SerialNumberTextBox.Text = String.Empty;
            this.licenseBindingSource.DataSource = this.CurrentLicenseDataSet.license;
            this.SerialNumberTextBox.Focus();
        }
        
        /// <summary>
        /// Processes the add serial number tab.
        /// </summary>
        /// <returns></returns>
        private Boolean ProcessAddSerialNumber() {
                
            Boolean processTabSuccessful = true;
            // Saving here persists every row added or removed on this page. The method returns
            // true regardless.
            this.SaveLicenseFile();
            return processTabSuccessful;
        }
        
        #endregion
        
        #region NextStepsTab

        /// <summary>
        /// Prepares the next steps tab.
        /// </summary>
        private void PrepareNextSteps() {
                
            this.InstructionsLabel.Text = Resources.AddSerialNumbersInstructions_NextSteps;
            
            // Only text is set here. The page's layout and button wiring come from
            // InitializeComponent.
            this.NextStepAddSerialNumbersDescriptionLabel.Text = Resources.AddSerialNumbersDescription_NextStep;
                
            this.NextStepAddUsersDescriptionLabel.Text = Resources.AssociateUsersDescription;
            
            this.NextStepGetHelpLabel.Text = Resources.GetHelpDescription_NextStep;
            
            // The flag comes from Program.LicenseFileManager's data set, not
            // CurrentLicenseDataSet. When it is false, both the associate-users label and its
            // button are disabled.
            Boolean hasDesignerForWeb = Program.LicenseFileManager.LicenseDataSet.CanAddDesignerForWebLicenses;
            this.NextStepAddUsersDescriptionLabel.Enabled = hasDesignerForWeb;
            this.AssociateUsersButton.Enabled = hasDesignerForWeb;
        }
        
        /// <summary>
        /// Processes the next steps tab.
        /// </summary>
        /// <returns></returns>
        private Boolean ProcessNextSteps() {
            
            // The final page has nothing to commit, so processing it always succeeds.
            Boolean processTabSuccessful = true;
            
            return processTabSuccessful;
        }
        #endregion
        
        #region AddSerialNumber
        
        /// <summary>
        /// adds a serial number to the dataset. This method should be the last
        /// thing that is done after the serial number has been validated.
        /// </summary>
        /// <param name="licenseResponse">The serial number information returned from the activation service.</param>
        private void AddNewLicense(WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseResponse licenseResponse) {
            // Any failure is logged with the serial number and then thrown again to the
            // RunWorkerCompleted handler that called this method.
            try {
                LoggingManager.LogEvent("Attempting to add Serial Number to License DataSet",
                    "Serial Number: " + licenseResponse.SerialNumber,
                    System.Diagnostics.TraceEventType.Information);
                    
                // NewlicenseRow gives a detached row with the table's schema. Only count,
                // licenseId and productId are filled from the response, and the other columns keep
                // their defaults.
                WelvoVia.Licensing.LicenseDataSet.licenseRow newLicense =
                    this.CurrentLicenseDataSet.license.NewlicenseRow();
                
                newLicense.count = licenseResponse.LicenseCount;
                newLicense.licenseId = licenseResponse.SerialNumber;
                newLicense.productId = licenseResponse.ProductId;
                
                // Attaching the row to the table is what makes it appear in the grid through the
                // binding source.
                this.CurrentLicenseDataSet.license.AddlicenseRow(newLicense);
                
                LoggingManager.LogEvent("Success - added Serial Number to License DataSet",
                    "Serial Number: " + licenseResponse.SerialNumber,
                    System.Diagnostics.TraceEventType.Information);
            }
            catch (Exception ex) {
                LoggingManager.LogEvent("Error adding Serial Number to License DataSet",
                    "Serial Number: " + licenseResponse.SerialNumber + " - " + ex.ToString(),
                    System.Diagnostics.TraceEventType.Error);
        
                throw ex;
            }
        }
        
        /// <summary>
        /// Toggles the enabled state of the controls on this form.
        /// This used for supplying visual feedback to the user.
        /// </summary>
        /// <param name="enable">Determines if the controls should be enabled or not.</param>
        private void EnableControls(Boolean enable) {
            
            // All three inputs are turned off while a request runs. RunWorkerAsync throws
            // InvalidOperationException if called again while the worker is still busy.
            AddSerialNumberButton.Enabled = enable;
            SerialNumberTextBox.Enabled = enable;
            SerialNumberUltraGrid.Enabled = enable;
        }
        
        #region BackgroundWorker

        /// <summary>
        /// Handles the Click event of the AddSerialNumberButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void AddSerialNumberButton_Click(object sender, EventArgs e) {
            // Empty text does nothing. The text is not trimmed, so a box holding only spaces is
            // still sent to the service.
            if (!String.IsNullOrEmpty(SerialNumberTextBox.Text)) {
                
                LoggingManager.LogEvent("Attempting to validate Serial Number",
                    "Attempting to validate serial number: " + SerialNumberTextBox.Text,
                    System.Diagnostics.TraceEventType.Information);

                UpdateFormStatus("Contacting WelvoVia Results to validate Serial Number. Please wait...");
                ShowWaitPanel(true);
                EnableControls(false);
                // The request is built on the UI thread from the text box and passed as the worker
                // argument, so DoWork never reads controls itself.
                WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseRequest request = new WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseRequest();
                request.ComputerName = System.Environment.MachineName;
                request.SerialNumber = SerialNumberTextBox.Text;
                request.ProductName ="designerforweb";
                // Returns at once. The outcome arrives later in
                // addSerialNumberBackgroundWorker_RunWorkerCompleted.
                this.addSerialNumberBackgroundWorker.RunWorkerAsync(request);
            }
        }
        
        /// <summary>
        /// Handles the DoWork event of the addSerialNumberBackgroundWorker control.
        /// Sends the serial number to the activation service for validation.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.ComponentModel.DoWorkEventArgs"/> instance containing the event data.</param>
        private void addSerialNumberBackgroundWorker_DoWork(object sender, DoWorkEventArgs e) {
            // Cancellation is checked only once, before the service call. Returning here leaves
            // e.Result unset.
            if (this.addSerialNumberBackgroundWorker.CancellationPending) {
                UpdateFormStatus("Cancelling request to WelvoVia License Activation Service. Please wait...");
                return;
            }
            
            WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseResponse response = new WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseResponse();
            try {
                WelvoVia.DesignerForWeb.LicenseManager.ActivationService.Activation activationService = new WelvoVia.DesignerForWeb.LicenseManager.ActivationService.Activation();
                // e.Argument is the LicenseRequest built in AddSerialNumberButton_Click.
                response = activationService.ActivateProduct((WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseRequest)e.Argument);
            }
            catch (System.Web.Services.Protocols.SoapException soapEx) {
                // A SOAP fault means the service answered but refused the number. Any other
                // exception below means the call itself did not complete. Both are wrapped as
                // ApplicationException, and BackgroundWorker passes a thrown exception to
                // RunWorkerCompleted as e.Error.
                throw new ApplicationException("The WelvoVia Activation Service could not validate the Serial Number.", soapEx);
            }
            catch (Exception ex) {
                throw new ApplicationException("There was a problem reaching the WelvoVia Results License Activation Service. Please see the Help area for more information.", ex);
            }
            
            // A response that arrives but is not validated is also turned into an error, carrying
            // the service's own message.
            if (!response.Validated) {
                throw new ApplicationException(response.Message);
            }
            
            // Only a validated response reaches e.Result.
            e.Result = response;
        }
        
        /// <summary>
        /// Handles the RunWorkerCompleted event of the addSerialNumberBackgroundWorker control.
        /// Adds the validated serial number or reports why it was rejected.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.ComponentModel.RunWorkerCompletedEventArgs"/> instance containing the event data.</param>
        private void addSerialNumberBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e) {
            // e.Error is the exception thrown in DoWork, so its Message is either one of the
            // wrapper texts above or the service's rejection text.
            if (e.Error != null) {
                LoggingManager.LogEvent("Error - Serial Number could not be validated",
                    e.Error.ToString(),
                    System.Diagnostics.TraceEventType.Error);
                
                MessageBox.Show(this,
                    "The Serial Number cannot be verified: " + e.Error.Message,
                    "Serial Number not verified",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation);
            }
            else {
                try {
                    // The same result object is cast again for AddNewLicense just below.
                    WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseResponse response = e.Result as WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseResponse;
                    
                    LoggingManager.LogEvent("Success - Serial number validated successfully!",
                        "Serial Number: " + response.SerialNumber,
                        System.Diagnostics.TraceEventType.Information);
                    
                    this.AddNewLicense((WelvoVia.DesignerForWeb.LicenseManager.ActivationService.LicenseResponse)e.Result);
                    // The box is cleared only on success, so after a failure the user can correct
                    // the number they typed.
                    SerialNumberTextBox.Text = String.Empty;
                    SerialNumberTextBox.Focus();
                }
                catch (ApplicationException appEx) {
                    MessageBox.Show(this,
                        "There is a problem adding the Serial Number. " + appEx.Message,
                        "Problem adding Serial Number.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation);
                }
            }
            
            // These run after either branch, hiding the wait panel and re-enabling the inputs that
            // AddSerialNumberButton_Click disabled.
            UpdateFormStatus(String.Empty);
            ShowWaitPanel(false);
            EnableControls(true);
        }
        #endregion
        
        #region SerialNumberUltraGrid
        
        /// <summary>
        /// Handles the BeforeRowDeleted event of the SerialNumberUltraGrid control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">
        ///     The <see cref="Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs"/> instance containing the event data.
        /// </param>
        private void SerialNumberUltraGrid_BeforeRowsDeleted(object sender, BeforeRowsDeletedEventArgs e) {
            
            // Turns off the grid's built-in confirmation so that only this form's prompt is shown.
            e.DisplayPromptMsg = false;
            DialogResult licenseRowDelete = this.GetDeleteLicenseRowPrompt();
            if (licenseRowDelete == DialogResult.Yes) {
                
                String serialNumbers = String.Empty;
                // Builds a comma-separated list for the log. For example, rows X and Y give "X,Y,"
                // and the trim below makes it "X,Y".
                foreach (UltraGridRow deleteRow in e.Rows) {
                    serialNumbers = serialNumbers 
                        + deleteRow.Cells[this.CurrentLicenseDataSet.license.licenseIdColumn.ColumnName].Value.ToString() 
                        + ",";
                }
                if (serialNumbers.EndsWith(",")) {
                    serialNumbers = serialNumbers.TrimEnd(char.Parse(","));
                }

                LoggingManager.LogEvent("Removing Serial Number(s)",
                    "Serial Number(s) - " + serialNumbers,
                    System.Diagnostics.TraceEventType.Information);

                // Leaving Cancel false lets the grid remove the rows from the bound license table.
                // Setting it true below keeps them.
                e.Cancel = false;
            }
            else {
                e.Cancel = true;
            }
        }
        
        /// <summary>
        /// Handles the ClickCellButton event of the SerialNumberUltraGrid control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="Infragistics.Win.UltraWinGrid.CellEventArgs"/> instance containing the event data.</param>
        private void SerialNumberUltraGrid_ClickCellButton(object sender, CellEventArgs e) {
            // The key matches the button column built in InitializeComponent. Row.Delete raises
            // BeforeRowsDeleted, so the confirmation prompt applies to the Remove button too.
            if (e.Cell.Column.Key == "DeleteSerialNumberColumn") {
                e.Cell.Row.Delete();
            }
        }
        
        #endregion
        
        #region SerialNumberTextBox
        
        /// <summary>
        /// Handles the KeyPress event of the SerialNumberTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        private void SerialNumberTextBox_KeyPress(object sender, KeyPressEventArgs e) {
            // Enter key handling
            if (e.KeyChar == char.Parse("\r")) {
                // Enter in the box goes through the same path as the button, including its
                // empty-text check.
                this.AddSerialNumberButton_Click(sender, EventArgs.Empty);
                // Marks the carriage return as handled so the text box does not process it
                // further.
                e.Handled = true;
            }
        }
        
        /// <summary>
        /// Handles the Enter event of the SerialNumberTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void SerialNumberTextBox_Enter(object sender, EventArgs e) {
            // Paired with SerialNumberTextBox_Leave: the current AcceptButton is saved and then
            // cleared for as long as the box has focus.
            _defaultAcceptButton = this.AcceptButton;
            this.AcceptButton = null;
        }
        
        /// <summary>
        /// Handles the Leave event of the SerialNumberTextBox control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void SerialNumberTextBox_Leave(object sender, EventArgs e) {
            // Restores whatever AcceptButton was saved when the box gained focus.
            this.AcceptButton = _defaultAcceptButton;
        }
        #endregion
        #endregion
        
        #region NextStepsTab
        
        /// <summary>
        /// Handles the Click event of the AddSerialNumberNextStepButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void AddSerialNumberNextStepButton_Click(object sender, EventArgs e) {
            // Tabs[0] is the serial number entry page, as set by the order passed to
            // Tabs.AddRange.
            this.tabControl.SelectedTab = this.tabControl.Tabs[0];
        }
        
        /// <summary>
        /// Handles the Click event of the AssociateUsersButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void AssociateUsersButton_Click(object sender, EventArgs e) {
            // Hands Tasks.AssociateUsers to the inherited SetNextStep. The button is enabled only
            // when PrepareNextSteps found the flag true.
            this.SetNextStep(Tasks.AssociateUsers);
        }

        /// <summary>
        /// Handles the Click event of the GetHelpButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void GetHelpButton_Click(object sender, EventArgs e) {
            // Hands Tasks.GetHelp to the inherited SetNextStep. Unlike the associate-users button,
            // this one is never disabled.
            this.SetNextStep(Tasks.GetHelp);
        }
        #endregion
        #endregion
    }
}
