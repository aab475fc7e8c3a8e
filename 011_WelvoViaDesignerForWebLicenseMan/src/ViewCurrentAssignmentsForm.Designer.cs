namespace WelvoVia.DesignerForWeb.LicenseManager
{
    partial class ViewCurrentAssignmentsForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("license", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("licenseId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("count");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("dataSourceType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("expires");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("productId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("userCount");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FK_license_user");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeleteSerialNumberColumn", 0);
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("FK_license_user", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("userId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("database");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("url");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("licenseId");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeleteUserColumn", 0);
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
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab(true);
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.CurrentAssignmentsTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.CurrentAssignmentsUltraGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.licenseDataSetBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.NextStepsTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ExportToExcelLabel = new Infragistics.Win.Misc.UltraLabel();
            this.ExportToExcelButton = new System.Windows.Forms.Button();
            this.AssociateUsersButton = new System.Windows.Forms.Button();
            this.NextStepAddUsersDescriptionLabel = new Infragistics.Win.Misc.UltraLabel();
            this.NextStepAddSerialNumbersDescriptionLabel = new Infragistics.Win.Misc.UltraLabel();
            this.AddSerialNumberNextStepButton = new System.Windows.Forms.Button();
            this.saveExcelFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.CurrentAssignmentGridExcelExporter = new Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.tabControl.SuspendLayout();
            this.CurrentAssignmentsTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CurrentAssignmentsUltraGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.licenseDataSetBindingSource)).BeginInit();
            this.NextStepsTabPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.CurrentAssignmentsTabPage);
            this.tabControl.Controls.Add(this.NextStepsTabPage);
            this.tabControl.TabPageMargins.ForceSerialization = true;
            ultraTab1.TabPage = this.CurrentAssignmentsTabPage;
            ultraTab1.Text = "CurrentAssignmentsTabPage";
            ultraTab2.TabPage = this.NextStepsTabPage;
            ultraTab2.Text = "NextSteps";
            this.tabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2});
            this.tabControl.Controls.SetChildIndex(this.NextStepsTabPage, 0);
            this.tabControl.Controls.SetChildIndex(this.CurrentAssignmentsTabPage, 0);
            // 
            // CurrentAssignmentsTabPage
            // 
            this.CurrentAssignmentsTabPage.Controls.Add(this.CurrentAssignmentsUltraGrid);
            this.CurrentAssignmentsTabPage.Location = new System.Drawing.Point(-10000, -10000);
            this.CurrentAssignmentsTabPage.Name = "CurrentAssignmentsTabPage";
            this.CurrentAssignmentsTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // CurrentAssignmentsUltraGrid
            // 
            this.CurrentAssignmentsUltraGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.CurrentAssignmentsUltraGrid.DataSource = this.licenseDataSetBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Appearance = appearance1;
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
            ultraGridColumn8.ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always;
            ultraGridColumn8.Header.Caption = "";
            ultraGridColumn8.Header.ToolTipText = "Remove the selected Serial Number";
            ultraGridColumn8.Header.VisiblePosition = 7;
            ultraGridColumn8.NullText = "Remove";
            ultraGridColumn8.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            ultraGridColumn8.Width = 51;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7,
            ultraGridColumn8});
            ultraGridColumn9.Header.VisiblePosition = 0;
            ultraGridColumn9.Hidden = true;
            ultraGridColumn10.Header.Caption = "User Name";
            ultraGridColumn10.Header.ToolTipText = "ACT! User Name";
            ultraGridColumn10.Header.VisiblePosition = 1;
            ultraGridColumn11.Header.Caption = "Database";
            ultraGridColumn11.Header.ToolTipText = "ACT! Database containing this ACT! User";
            ultraGridColumn11.Header.VisiblePosition = 2;
            ultraGridColumn12.Header.VisiblePosition = 3;
            ultraGridColumn12.Hidden = true;
            ultraGridColumn13.Header.VisiblePosition = 4;
            ultraGridColumn13.Hidden = true;
            ultraGridColumn14.ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always;
            ultraGridColumn14.Header.Caption = "";
            ultraGridColumn14.Header.ToolTipText = "Remove the selected ACT! User from the Serial Number";
            ultraGridColumn14.Header.VisiblePosition = 5;
            ultraGridColumn14.NullText = "Remove";
            ultraGridColumn14.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;
            ultraGridColumn14.Width = 51;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12,
            ultraGridColumn13,
            ultraGridColumn14});
            this.CurrentAssignmentsUltraGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.CurrentAssignmentsUltraGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.CurrentAssignmentsUltraGrid.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.True;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.CellAppearance = appearance8;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.RowAppearance = appearance11;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.CurrentAssignmentsUltraGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.CurrentAssignmentsUltraGrid.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CurrentAssignmentsUltraGrid.Location = new System.Drawing.Point(3, 3);
            this.CurrentAssignmentsUltraGrid.Name = "CurrentAssignmentsUltraGrid";
            this.CurrentAssignmentsUltraGrid.Size = new System.Drawing.Size(590, 237);
            this.CurrentAssignmentsUltraGrid.TabIndex = 0;
            this.CurrentAssignmentsUltraGrid.Text = "ultraGrid1";
            this.CurrentAssignmentsUltraGrid.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.CurrentAssignmentsUltraGrid_ClickCellButton);
            this.CurrentAssignmentsUltraGrid.BeforeRowsDeleted += new Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventHandler(this.CurrentAssignmentsUltraGrid_BeforeRowsDeleted);
            // 
            // licenseDataSetBindingSource
            // 
            this.licenseDataSetBindingSource.DataMember = "license";
            this.licenseDataSetBindingSource.DataSource = typeof(WelvoVia.Licensing.LicenseDataSet);
            // 
            // NextStepsTabPage
            // 
            this.NextStepsTabPage.Controls.Add(this.ExportToExcelLabel);
            this.NextStepsTabPage.Controls.Add(this.ExportToExcelButton);
            this.NextStepsTabPage.Controls.Add(this.AssociateUsersButton);
            this.NextStepsTabPage.Controls.Add(this.NextStepAddUsersDescriptionLabel);
            this.NextStepsTabPage.Controls.Add(this.NextStepAddSerialNumbersDescriptionLabel);
            this.NextStepsTabPage.Controls.Add(this.AddSerialNumberNextStepButton);
            this.NextStepsTabPage.Location = new System.Drawing.Point(0, 0);
            this.NextStepsTabPage.Name = "NextStepsTabPage";
            this.NextStepsTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // ExportToExcelLabel
            // 
            this.ExportToExcelLabel.Location = new System.Drawing.Point(67, 11);
            this.ExportToExcelLabel.Name = "ExportToExcelLabel";
            this.ExportToExcelLabel.Size = new System.Drawing.Size(526, 58);
            this.ExportToExcelLabel.TabIndex = 13;
            // 
            // ExportToExcelButton
            // 
            this.ExportToExcelButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.ExportExcel;
            this.ExportToExcelButton.Location = new System.Drawing.Point(3, 11);
            this.ExportToExcelButton.Name = "ExportToExcelButton";
            this.ExportToExcelButton.Size = new System.Drawing.Size(58, 58);
            this.ExportToExcelButton.TabIndex = 0;
            this.ExportToExcelButton.UseVisualStyleBackColor = true;
            this.ExportToExcelButton.Click += new System.EventHandler(this.ExportToExcelButton_Click);
            // 
            // AssociateUsersButton
            // 
            this.AssociateUsersButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.AssociateUsersButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Users;
            this.AssociateUsersButton.Location = new System.Drawing.Point(3, 179);
            this.AssociateUsersButton.Name = "AssociateUsersButton";
            this.AssociateUsersButton.Size = new System.Drawing.Size(58, 58);
            this.AssociateUsersButton.TabIndex = 2;
            this.AssociateUsersButton.UseVisualStyleBackColor = true;
            this.AssociateUsersButton.Click += new System.EventHandler(this.AssociateUsersButton_Click);
            // 
            // NextStepAddUsersDescriptionLabel
            // 
            this.NextStepAddUsersDescriptionLabel.Location = new System.Drawing.Point(67, 179);
            this.NextStepAddUsersDescriptionLabel.Name = "NextStepAddUsersDescriptionLabel";
            this.NextStepAddUsersDescriptionLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepAddUsersDescriptionLabel.TabIndex = 11;
            // 
            // NextStepAddSerialNumbersDescriptionLabel
            // 
            this.NextStepAddSerialNumbersDescriptionLabel.Location = new System.Drawing.Point(67, 95);
            this.NextStepAddSerialNumbersDescriptionLabel.Name = "NextStepAddSerialNumbersDescriptionLabel";
            this.NextStepAddSerialNumbersDescriptionLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepAddSerialNumbersDescriptionLabel.TabIndex = 10;
            // 
            // AddSerialNumberNextStepButton
            // 
            this.AddSerialNumberNextStepButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.SecurityLock;
            this.AddSerialNumberNextStepButton.Location = new System.Drawing.Point(3, 95);
            this.AddSerialNumberNextStepButton.Name = "AddSerialNumberNextStepButton";
            this.AddSerialNumberNextStepButton.Size = new System.Drawing.Size(58, 58);
            this.AddSerialNumberNextStepButton.TabIndex = 1;
            this.AddSerialNumberNextStepButton.UseVisualStyleBackColor = true;
            this.AddSerialNumberNextStepButton.Click += new System.EventHandler(this.AddSerialNumberNextStepButton_Click);
            // 
            // saveExcelFileDialog
            // 
            this.saveExcelFileDialog.DefaultExt = "xls";
            this.saveExcelFileDialog.FileName = "WelvoViaLicenseManager_DesignerForWeb.xls";
            this.saveExcelFileDialog.Filter = "Excel 97-2003 Workbook (*.xls)|*.xls";
            this.saveExcelFileDialog.Title = "Save WelvoVia License Manager Excel Export";
            // 
            // CurrentAssignmentGridExcelExporter
            // 
            this.CurrentAssignmentGridExcelExporter.DefaultWorkbookPaletteMode = Infragistics.Excel.WorkbookPaletteMode.StandardPalette;
            // 
            // ViewCurrentAssignmentsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(620, 400);
            this.Name = "ViewCurrentAssignmentsForm";
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.tabControl.ResumeLayout(false);
            this.CurrentAssignmentsTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.CurrentAssignmentsUltraGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.licenseDataSetBindingSource)).EndInit();
            this.NextStepsTabPage.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl CurrentAssignmentsTabPage;
        private Infragistics.Win.UltraWinGrid.UltraGrid CurrentAssignmentsUltraGrid;
        private System.Windows.Forms.BindingSource licenseDataSetBindingSource;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl NextStepsTabPage;
        private System.Windows.Forms.Button AssociateUsersButton;
        private Infragistics.Win.Misc.UltraLabel NextStepAddUsersDescriptionLabel;
        private Infragistics.Win.Misc.UltraLabel NextStepAddSerialNumbersDescriptionLabel;
        private System.Windows.Forms.Button AddSerialNumberNextStepButton;
        private System.Windows.Forms.SaveFileDialog saveExcelFileDialog;
        private Infragistics.Win.Misc.UltraLabel ExportToExcelLabel;
        private System.Windows.Forms.Button ExportToExcelButton;
        private Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter CurrentAssignmentGridExcelExporter;
    }
}
