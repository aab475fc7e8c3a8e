namespace WelvoVia.DesignerForWeb.LicenseManager
{
    partial class AssociateUsersForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("license", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("licenseId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("count");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("dataSourceType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("expires");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("productId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("userCount");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FK_license_user");
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("FK_license_user", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("userId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("database");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("url");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("licenseId");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand3 = new Infragistics.Win.UltraWinGrid.UltraGridBand("FK_license_user", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("userId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("database");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("url");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("licenseId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeleteUserColumn", 0);
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            this.SelectActDatabaseTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ActDatabaseLabel = new Infragistics.Win.Misc.UltraLabel();
            this.ActPasswordTextbox = new System.Windows.Forms.TextBox();
            this.ActUsernameTextbox = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.ActDatabaseButton = new System.Windows.Forms.Button();
            this.AddActUsersTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.LicensesRemainingLabel = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.AssociateUsersButton = new System.Windows.Forms.Button();
            this.ActUsersComboBox = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.SerialNumberComboBox = new Infragistics.Win.UltraWinGrid.UltraCombo();
            this.licenseBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.SelectedActDatabaseLabel = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.AssociateActUsersUltraGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.fKlicenseuserBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.NextStepsTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.AssociateUsersNextStepButton = new System.Windows.Forms.Button();
            this.NextStepAddUsersDescriptionLabel = new Infragistics.Win.Misc.UltraLabel();
            this.NextStepViewCurrentAssignmentsDescriptionLabel = new Infragistics.Win.Misc.UltraLabel();
            this.ViewCurrentAssignmentsNextStepButton = new System.Windows.Forms.Button();
            this.selectActDatabaseDialog = new System.Windows.Forms.OpenFileDialog();
            this.verifyActDatabaseBackgroundWorker = new System.ComponentModel.BackgroundWorker();
            this.retrieveActUsersBackgroundWorker = new System.ComponentModel.BackgroundWorker();
            this.IncludeInactiveUsersCheckbox = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.tabControl.SuspendLayout();
            this.SelectActDatabaseTabPage.SuspendLayout();
            this.AddActUsersTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SerialNumberComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.licenseBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AssociateActUsersUltraGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.fKlicenseuserBindingSource)).BeginInit();
            this.NextStepsTabPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.SelectActDatabaseTabPage);
            this.tabControl.Controls.Add(this.AddActUsersTabPage);
            this.tabControl.Controls.Add(this.NextStepsTabPage);
            this.tabControl.TabPageMargins.ForceSerialization = true;
            ultraTab1.TabPage = this.SelectActDatabaseTabPage;
            ultraTab1.Text = "SelectActDatabase";
            ultraTab2.TabPage = this.AddActUsersTabPage;
            ultraTab2.Text = "AddActUsers";
            ultraTab3.TabPage = this.NextStepsTabPage;
            ultraTab3.Text = "NextSteps";
            this.tabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3});
            this.tabControl.Controls.SetChildIndex(this.NextStepsTabPage, 0);
            this.tabControl.Controls.SetChildIndex(this.AddActUsersTabPage, 0);
            this.tabControl.Controls.SetChildIndex(this.SelectActDatabaseTabPage, 0);
            // 
            // SelectActDatabaseTabPage
            // 
            this.SelectActDatabaseTabPage.Controls.Add(this.ActDatabaseLabel);
            this.SelectActDatabaseTabPage.Controls.Add(this.ActPasswordTextbox);
            this.SelectActDatabaseTabPage.Controls.Add(this.ActUsernameTextbox);
            this.SelectActDatabaseTabPage.Controls.Add(this.label5);
            this.SelectActDatabaseTabPage.Controls.Add(this.label4);
            this.SelectActDatabaseTabPage.Controls.Add(this.label3);
            this.SelectActDatabaseTabPage.Controls.Add(this.ActDatabaseButton);
            this.SelectActDatabaseTabPage.Location = new System.Drawing.Point(-10000, -10000);
            this.SelectActDatabaseTabPage.Name = "SelectActDatabaseTabPage";
            this.SelectActDatabaseTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // ActDatabaseLabel
            // 
            this.ActDatabaseLabel.Location = new System.Drawing.Point(137, 37);
            this.ActDatabaseLabel.Name = "ActDatabaseLabel";
            this.ActDatabaseLabel.Size = new System.Drawing.Size(456, 38);
            this.ActDatabaseLabel.TabIndex = 14;
            this.ActDatabaseLabel.Text = "(none selected)";
            // 
            // ActPasswordTextbox
            // 
            this.ActPasswordTextbox.Location = new System.Drawing.Point(68, 108);
            this.ActPasswordTextbox.Name = "ActPasswordTextbox";
            this.ActPasswordTextbox.PasswordChar = '*';
            this.ActPasswordTextbox.Size = new System.Drawing.Size(154, 20);
            this.ActPasswordTextbox.TabIndex = 2;
            // 
            // ActUsernameTextbox
            // 
            this.ActUsernameTextbox.Location = new System.Drawing.Point(68, 81);
            this.ActUsernameTextbox.Name = "ActUsernameTextbox";
            this.ActUsernameTextbox.Size = new System.Drawing.Size(154, 20);
            this.ActUsernameTextbox.TabIndex = 1;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(3, 111);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(56, 13);
            this.label5.TabIndex = 11;
            this.label5.Text = "Password:";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(3, 84);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(58, 13);
            this.label4.TabIndex = 10;
            this.label4.Text = "Username:";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(3, 37);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(128, 13);
            this.label3.TabIndex = 9;
            this.label3.Text = "Selected ACT! Database:";
            // 
            // ActDatabaseButton
            // 
            this.ActDatabaseButton.Location = new System.Drawing.Point(3, 11);
            this.ActDatabaseButton.Name = "ActDatabaseButton";
            this.ActDatabaseButton.Size = new System.Drawing.Size(123, 23);
            this.ActDatabaseButton.TabIndex = 0;
            this.ActDatabaseButton.Text = "Select ACT! Database";
            this.ActDatabaseButton.UseVisualStyleBackColor = true;
            this.ActDatabaseButton.Click += new System.EventHandler(this.ActDatabaseButton_Click);
            // 
            // AddActUsersTabPage
            // 
            this.AddActUsersTabPage.Controls.Add(this.IncludeInactiveUsersCheckbox);
            this.AddActUsersTabPage.Controls.Add(this.LicensesRemainingLabel);
            this.AddActUsersTabPage.Controls.Add(this.label7);
            this.AddActUsersTabPage.Controls.Add(this.AssociateUsersButton);
            this.AddActUsersTabPage.Controls.Add(this.ActUsersComboBox);
            this.AddActUsersTabPage.Controls.Add(this.label6);
            this.AddActUsersTabPage.Controls.Add(this.label2);
            this.AddActUsersTabPage.Controls.Add(this.SerialNumberComboBox);
            this.AddActUsersTabPage.Controls.Add(this.SelectedActDatabaseLabel);
            this.AddActUsersTabPage.Controls.Add(this.label1);
            this.AddActUsersTabPage.Controls.Add(this.AssociateActUsersUltraGrid);
            this.AddActUsersTabPage.Location = new System.Drawing.Point(0, 0);
            this.AddActUsersTabPage.Name = "AddActUsersTabPage";
            this.AddActUsersTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // LicensesRemainingLabel
            // 
            this.LicensesRemainingLabel.AutoSize = true;
            this.LicensesRemainingLabel.Location = new System.Drawing.Point(382, 40);
            this.LicensesRemainingLabel.Name = "LicensesRemainingLabel";
            this.LicensesRemainingLabel.Size = new System.Drawing.Size(13, 13);
            this.LicensesRemainingLabel.TabIndex = 10;
            this.LicensesRemainingLabel.Text = "0";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(271, 40);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(105, 13);
            this.label7.TabIndex = 9;
            this.label7.Text = "Licenses Remaining:";
            // 
            // AssociateUsersButton
            // 
            this.AssociateUsersButton.Location = new System.Drawing.Point(271, 66);
            this.AssociateUsersButton.Name = "AssociateUsersButton";
            this.AssociateUsersButton.Size = new System.Drawing.Size(206, 23);
            this.AssociateUsersButton.TabIndex = 2;
            this.AssociateUsersButton.Text = "Associate ACT! User with Serial Number";
            this.AssociateUsersButton.UseVisualStyleBackColor = true;
            this.AssociateUsersButton.Click += new System.EventHandler(this.AssociateUsersButton_Click);
            // 
            // ActUsersComboBox
            // 
            this.ActUsersComboBox.DisplayMember = "Name";
            this.ActUsersComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ActUsersComboBox.FormattingEnabled = true;
            this.ActUsersComboBox.Location = new System.Drawing.Point(86, 66);
            this.ActUsersComboBox.Name = "ActUsersComboBox";
            this.ActUsersComboBox.Size = new System.Drawing.Size(179, 21);
            this.ActUsersComboBox.TabIndex = 1;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(4, 69);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(59, 13);
            this.label6.TabIndex = 6;
            this.label6.Text = "ACT! User:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(4, 40);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(76, 13);
            this.label2.TabIndex = 5;
            this.label2.Text = "Serial Number:";
            // 
            // SerialNumberComboBox
            // 
            this.SerialNumberComboBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal;
            this.SerialNumberComboBox.DataSource = this.licenseBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.SerialNumberComboBox.DisplayLayout.Appearance = appearance1;
            ultraGridColumn1.Header.Caption = "Registered Serial Number";
            ultraGridColumn1.Header.ToolTipText = "Registered Serial Number of WelvoVia Designer License";
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn2.Header.Caption = "Number of Licenses";
            ultraGridColumn2.Header.ToolTipText = "Number of Licenses allowed with the current WelvoVia Designer Serial Number";
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.Hidden = true;
            ultraGridColumn4.Header.VisiblePosition = 3;
            ultraGridColumn4.Hidden = true;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.Hidden = true;
            ultraGridColumn6.Header.Caption = "Licenses Used";
            ultraGridColumn6.Header.ToolTipText = "Number of ACT! Users currently associated with this Serial Number";
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7});
            ultraGridColumn8.Header.VisiblePosition = 0;
            ultraGridColumn9.Header.VisiblePosition = 1;
            ultraGridColumn10.Header.VisiblePosition = 2;
            ultraGridColumn11.Header.VisiblePosition = 3;
            ultraGridColumn12.Header.VisiblePosition = 4;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn8,
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12});
            this.SerialNumberComboBox.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.SerialNumberComboBox.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.SerialNumberComboBox.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.SerialNumberComboBox.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.SerialNumberComboBox.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.SerialNumberComboBox.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.SerialNumberComboBox.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.SerialNumberComboBox.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.SerialNumberComboBox.DisplayLayout.MaxColScrollRegions = 1;
            this.SerialNumberComboBox.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.SerialNumberComboBox.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.SerialNumberComboBox.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.SerialNumberComboBox.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.SerialNumberComboBox.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.SerialNumberComboBox.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.SerialNumberComboBox.DisplayLayout.Override.CellAppearance = appearance8;
            this.SerialNumberComboBox.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.SerialNumberComboBox.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.SerialNumberComboBox.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.SerialNumberComboBox.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.SerialNumberComboBox.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.SerialNumberComboBox.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.SerialNumberComboBox.DisplayLayout.Override.RowAppearance = appearance11;
            this.SerialNumberComboBox.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.SerialNumberComboBox.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.SerialNumberComboBox.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.SerialNumberComboBox.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.SerialNumberComboBox.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.SerialNumberComboBox.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.SerialNumberComboBox.DisplayMember = "licenseId";
            this.SerialNumberComboBox.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Default;
            this.SerialNumberComboBox.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList;
            this.SerialNumberComboBox.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SerialNumberComboBox.LimitToList = true;
            this.SerialNumberComboBox.Location = new System.Drawing.Point(86, 35);
            this.SerialNumberComboBox.Name = "SerialNumberComboBox";
            this.SerialNumberComboBox.Size = new System.Drawing.Size(179, 22);
            this.SerialNumberComboBox.TabIndex = 0;
            this.SerialNumberComboBox.ValueMember = "licenseId";
            this.SerialNumberComboBox.ValueChanged += new System.EventHandler(this.SerialNumberComboBox_ValueChanged);
            // 
            // licenseBindingSource
            // 
            this.licenseBindingSource.DataMember = "license";
            this.licenseBindingSource.DataSource = typeof(WelvoVia.Licensing.LicenseDataSet);
            // 
            // SelectedActDatabaseLabel
            // 
            this.SelectedActDatabaseLabel.AutoSize = true;
            this.SelectedActDatabaseLabel.Location = new System.Drawing.Point(138, 11);
            this.SelectedActDatabaseLabel.Name = "SelectedActDatabaseLabel";
            this.SelectedActDatabaseLabel.Size = new System.Drawing.Size(0, 13);
            this.SelectedActDatabaseLabel.TabIndex = 3;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(4, 11);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(128, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Selected ACT! Database:";
            // 
            // AssociateActUsersUltraGrid
            // 
            this.AssociateActUsersUltraGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.AssociateActUsersUltraGrid.DataSource = this.fKlicenseuserBindingSource;
            appearance13.BackColor = System.Drawing.SystemColors.Window;
            appearance13.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.AssociateActUsersUltraGrid.DisplayLayout.Appearance = appearance13;
            ultraGridColumn13.Header.VisiblePosition = 0;
            ultraGridColumn13.Hidden = true;
            ultraGridColumn14.Header.Caption = "User Name";
            ultraGridColumn14.Header.ToolTipText = "ACT! User Name";
            ultraGridColumn14.Header.VisiblePosition = 1;
            ultraGridColumn15.Header.Caption = "ACT! Database";
            ultraGridColumn15.Header.ToolTipText = "ACT! Database containing this ACT! User";
            ultraGridColumn15.Header.VisiblePosition = 3;
            ultraGridColumn15.Width = 119;
            ultraGridColumn16.Header.VisiblePosition = 4;
            ultraGridColumn16.Hidden = true;
            ultraGridColumn17.Header.Caption = "Serial Number";
            ultraGridColumn17.Header.ToolTipText = "WelvoVia Designer Serial Number associated with this ACT! User";
            ultraGridColumn17.Header.VisiblePosition = 2;
            ultraGridColumn17.Hidden = true;
            ultraGridColumn17.Width = 108;
            ultraGridColumn18.ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always;
            ultraGridColumn18.Header.Caption = "";
            ultraGridColumn18.Header.ToolTipText = "Remove the selected ACT! User from the Serial Number";
            ultraGridColumn18.Header.VisiblePosition = 5;
            ultraGridColumn18.NullText = "Remove";
            ultraGridColumn18.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            ultraGridColumn18.Width = 51;
            ultraGridBand3.Columns.AddRange(new object[] {
            ultraGridColumn13,
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn18});
            this.AssociateActUsersUltraGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand3);
            this.AssociateActUsersUltraGrid.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.AssociateActUsersUltraGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance14.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance14.BorderColor = System.Drawing.SystemColors.Window;
            this.AssociateActUsersUltraGrid.DisplayLayout.GroupByBox.Appearance = appearance14;
            appearance15.ForeColor = System.Drawing.SystemColors.GrayText;
            this.AssociateActUsersUltraGrid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance15;
            this.AssociateActUsersUltraGrid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance16.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance16.BackColor2 = System.Drawing.SystemColors.Control;
            appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance16.ForeColor = System.Drawing.SystemColors.GrayText;
            this.AssociateActUsersUltraGrid.DisplayLayout.GroupByBox.PromptAppearance = appearance16;
            this.AssociateActUsersUltraGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.AssociateActUsersUltraGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance17.BackColor = System.Drawing.SystemColors.Window;
            appearance17.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.ActiveCellAppearance = appearance17;
            appearance18.BackColor = System.Drawing.SystemColors.Highlight;
            appearance18.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.ActiveRowAppearance = appearance18;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance19.BackColor = System.Drawing.SystemColors.Window;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.CardAreaAppearance = appearance19;
            appearance20.BorderColor = System.Drawing.Color.Silver;
            appearance20.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.CellAppearance = appearance20;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.CellPadding = 0;
            appearance21.BackColor = System.Drawing.SystemColors.Control;
            appearance21.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance21.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance21.BorderColor = System.Drawing.SystemColors.Window;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.GroupByRowAppearance = appearance21;
            appearance22.TextHAlignAsString = "Left";
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.HeaderAppearance = appearance22;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance23.BackColor = System.Drawing.SystemColors.Window;
            appearance23.BorderColor = System.Drawing.Color.Silver;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.RowAppearance = appearance23;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            appearance24.BackColor = System.Drawing.SystemColors.ControlLight;
            this.AssociateActUsersUltraGrid.DisplayLayout.Override.TemplateAddRowAppearance = appearance24;
            this.AssociateActUsersUltraGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.AssociateActUsersUltraGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.AssociateActUsersUltraGrid.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.AssociateActUsersUltraGrid.Location = new System.Drawing.Point(3, 116);
            this.AssociateActUsersUltraGrid.Name = "AssociateActUsersUltraGrid";
            this.AssociateActUsersUltraGrid.Size = new System.Drawing.Size(590, 124);
            this.AssociateActUsersUltraGrid.TabIndex = 3;
            this.AssociateActUsersUltraGrid.Text = "ultraGrid1";
            this.AssociateActUsersUltraGrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.AssociateActUsersUltraGrid_ClickCellButton);
            this.AssociateActUsersUltraGrid.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this.AssociateActUsersUltraGrid_BeforeRowsDeleted);
            // 
            // fKlicenseuserBindingSource
            // 
            this.fKlicenseuserBindingSource.DataMember = "FK_license_user";
            this.fKlicenseuserBindingSource.DataSource = this.licenseBindingSource;
            // 
            // NextStepsTabPage
            // 
            this.NextStepsTabPage.Controls.Add(this.AssociateUsersNextStepButton);
            this.NextStepsTabPage.Controls.Add(this.NextStepAddUsersDescriptionLabel);
            this.NextStepsTabPage.Controls.Add(this.NextStepViewCurrentAssignmentsDescriptionLabel);
            this.NextStepsTabPage.Controls.Add(this.ViewCurrentAssignmentsNextStepButton);
            this.NextStepsTabPage.Location = new System.Drawing.Point(-10000, -10000);
            this.NextStepsTabPage.Name = "NextStepsTabPage";
            this.NextStepsTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // AssociateUsersNextStepButton
            // 
            this.AssociateUsersNextStepButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.AssociateUsersNextStepButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Users;
            this.AssociateUsersNextStepButton.Location = new System.Drawing.Point(3, 11);
            this.AssociateUsersNextStepButton.Name = "AssociateUsersNextStepButton";
            this.AssociateUsersNextStepButton.Size = new System.Drawing.Size(58, 58);
            this.AssociateUsersNextStepButton.TabIndex = 0;
            this.AssociateUsersNextStepButton.UseVisualStyleBackColor = true;
            this.AssociateUsersNextStepButton.Click += new System.EventHandler(this.AssociateUsersNextStepButton_Click);
            // 
            // NextStepAddUsersDescriptionLabel
            // 
            this.NextStepAddUsersDescriptionLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.NextStepAddUsersDescriptionLabel.Location = new System.Drawing.Point(67, 11);
            this.NextStepAddUsersDescriptionLabel.Name = "NextStepAddUsersDescriptionLabel";
            this.NextStepAddUsersDescriptionLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepAddUsersDescriptionLabel.TabIndex = 11;
            // 
            // NextStepViewCurrentAssignmentsDescriptionLabel
            // 
            this.NextStepViewCurrentAssignmentsDescriptionLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.NextStepViewCurrentAssignmentsDescriptionLabel.Location = new System.Drawing.Point(67, 95);
            this.NextStepViewCurrentAssignmentsDescriptionLabel.Name = "NextStepViewCurrentAssignmentsDescriptionLabel";
            this.NextStepViewCurrentAssignmentsDescriptionLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepViewCurrentAssignmentsDescriptionLabel.TabIndex = 10;
            // 
            // ViewCurrentAssignmentsNextStepButton
            // 
            this.ViewCurrentAssignmentsNextStepButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Settings;
            this.ViewCurrentAssignmentsNextStepButton.Location = new System.Drawing.Point(3, 95);
            this.ViewCurrentAssignmentsNextStepButton.Name = "ViewCurrentAssignmentsNextStepButton";
            this.ViewCurrentAssignmentsNextStepButton.Size = new System.Drawing.Size(58, 58);
            this.ViewCurrentAssignmentsNextStepButton.TabIndex = 1;
            this.ViewCurrentAssignmentsNextStepButton.UseVisualStyleBackColor = true;
            this.ViewCurrentAssignmentsNextStepButton.Click += new System.EventHandler(this.ViewCurrentAssignmentsNextStepButton_Click);
            // 
            // selectActDatabaseDialog
            // 
            this.selectActDatabaseDialog.DefaultExt = "PAD";
            this.selectActDatabaseDialog.Filter = "ACT! Database (*.PAD) | *.pad";
            this.selectActDatabaseDialog.Title = "Select ACT! Database (PAD)";
            // 
            // verifyActDatabaseBackgroundWorker
            // 
            this.verifyActDatabaseBackgroundWorker.WorkerSupportsCancellation = true;
            this.verifyActDatabaseBackgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.verifyActDatabaseBackgroundWorker_DoWork);
            this.verifyActDatabaseBackgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.verifyActDatabaseBackgroundWorker_RunWorkerCompleted);
            // 
            // retrieveActUsersBackgroundWorker
            // 
            this.retrieveActUsersBackgroundWorker.WorkerSupportsCancellation = true;
            this.retrieveActUsersBackgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.retrieveActUsersBackgroundWorker_DoWork);
            this.retrieveActUsersBackgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.retrieveActUsersBackgroundWorker_RunWorkerCompleted);
            // 
            // IncludeInactiveUsersCheckbox
            // 
            this.IncludeInactiveUsersCheckbox.AutoSize = true;
            this.IncludeInactiveUsersCheckbox.Location = new System.Drawing.Point(86, 93);
            this.IncludeInactiveUsersCheckbox.Name = "IncludeInactiveUsersCheckbox";
            this.IncludeInactiveUsersCheckbox.Size = new System.Drawing.Size(132, 17);
            this.IncludeInactiveUsersCheckbox.TabIndex = 11;
            this.IncludeInactiveUsersCheckbox.Text = "Include Inactive Users";
            this.IncludeInactiveUsersCheckbox.UseVisualStyleBackColor = true;
            this.IncludeInactiveUsersCheckbox.CheckedChanged += new System.EventHandler(this.IncludeInactiveUsersCheckbox_CheckedChanged);
            // 
            // AssociateUsersForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(620, 400);
            this.Name = "AssociateUsersForm";
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.tabControl.ResumeLayout(false);
            this.SelectActDatabaseTabPage.ResumeLayout(false);
            this.SelectActDatabaseTabPage.PerformLayout();
            this.AddActUsersTabPage.ResumeLayout(false);
            this.AddActUsersTabPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SerialNumberComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.licenseBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AssociateActUsersUltraGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.fKlicenseuserBindingSource)).EndInit();
            this.NextStepsTabPage.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl SelectActDatabaseTabPage;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl AddActUsersTabPage;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl NextStepsTabPage;
        private Infragistics.Win.Misc.UltraLabel ActDatabaseLabel;
        private System.Windows.Forms.TextBox ActPasswordTextbox;
        private System.Windows.Forms.TextBox ActUsernameTextbox;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button ActDatabaseButton;
        private Infragistics.Win.UltraWinGrid.UltraGrid AssociateActUsersUltraGrid;
        private System.Windows.Forms.Label SelectedActDatabaseLabel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private Infragistics.Win.UltraWinGrid.UltraCombo SerialNumberComboBox;
        private System.Windows.Forms.Button AssociateUsersButton;
        private System.Windows.Forms.ComboBox ActUsersComboBox;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Button AssociateUsersNextStepButton;
        private Infragistics.Win.Misc.UltraLabel NextStepAddUsersDescriptionLabel;
        private Infragistics.Win.Misc.UltraLabel NextStepViewCurrentAssignmentsDescriptionLabel;
        private System.Windows.Forms.Button ViewCurrentAssignmentsNextStepButton;
        private System.Windows.Forms.OpenFileDialog selectActDatabaseDialog;
        private System.ComponentModel.BackgroundWorker verifyActDatabaseBackgroundWorker;
        private System.Windows.Forms.BindingSource licenseBindingSource;
        private System.ComponentModel.BackgroundWorker retrieveActUsersBackgroundWorker;
        private System.Windows.Forms.Label LicensesRemainingLabel;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.BindingSource fKlicenseuserBindingSource;
        private System.Windows.Forms.CheckBox IncludeInactiveUsersCheckbox;
    }
}
