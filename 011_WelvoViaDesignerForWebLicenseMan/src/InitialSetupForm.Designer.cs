namespace WelvoVia.DesignerForWeb.LicenseManager
{
    partial class InitialSetupForm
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

        #region Form Controls

        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl SelectPathTabPage;
        private System.Windows.Forms.RadioButton PhysicalPathRadioButton;
        private System.Windows.Forms.RadioButton VirtualPathRadioButton;
        private System.Windows.Forms.GroupBox PhysicalPathGroupBox;
        private Infragistics.Win.Misc.UltraLabel PhysicalPathLabel;
        private System.Windows.Forms.Button SelectPhysicalPathButton;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.GroupBox VirtualPathGroupBox;
        private System.Windows.Forms.ComboBox VirtualDirectoryComboBox;
        private System.Windows.Forms.ComboBox WebServerComboBox;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.FolderBrowserDialog webPathBrowserDialog;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl CopyFilesTabPage;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl NextStepsTabPage;

        #endregion

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.UltraWinTabControl.UltraTab SelectPathTab = new Infragistics.Win.UltraWinTabControl.UltraTab(true);
            Infragistics.Win.UltraWinTabControl.UltraTab CopyFilesTab = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab NextStepsTab = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.SelectPathTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl(); ;
            this.PhysicalPathRadioButton = new System.Windows.Forms.RadioButton();
            this.VirtualPathRadioButton = new System.Windows.Forms.RadioButton();
            this.PhysicalPathGroupBox = new System.Windows.Forms.GroupBox();
            this.PhysicalPathLabel = new Infragistics.Win.Misc.UltraLabel();
            this.SelectPhysicalPathButton = new System.Windows.Forms.Button();
            this.label6 = new System.Windows.Forms.Label();
            this.VirtualPathGroupBox = new System.Windows.Forms.GroupBox();
            this.VirtualDirectoryComboBox = new System.Windows.Forms.ComboBox();
            this.WebServerComboBox = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.CopyFilesTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl(); ;
            this.btnInstallPre12 = new System.Windows.Forms.Button();
            this.DetailsLabel = new Infragistics.Win.Misc.UltraLabel();
            this.label5 = new System.Windows.Forms.Label();
            this.CurrentStatusLabel = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.SelectedPathLabel = new Infragistics.Win.Misc.UltraLabel();
            this.label3 = new System.Windows.Forms.Label();
            this.NextStepsTabPage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl(); ;
            this.NextStepInitialSetupDescriptionLabel = new Infragistics.Win.Misc.UltraLabel();
            this.InitialSetupNextStepButton = new System.Windows.Forms.Button();
            this.NextStepAddSerialNumbersDescriptionLabel = new Infragistics.Win.Misc.UltraLabel();
            this.AddSerialNumbersButton = new System.Windows.Forms.Button();
            this.webPathBrowserDialog = new System.Windows.Forms.FolderBrowserDialog();
            this.fileCopyBackgroundWorker = new System.ComponentModel.BackgroundWorker();
            this.iisresetBackgroundWorker = new System.ComponentModel.BackgroundWorker();
            this.btnInstall12 = new System.Windows.Forms.Button();
            this.label7 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.tabControl.SuspendLayout();
            this.SelectPathTabPage.SuspendLayout();
            this.PhysicalPathGroupBox.SuspendLayout();
            this.VirtualPathGroupBox.SuspendLayout();
            this.CopyFilesTabPage.SuspendLayout();
            this.NextStepsTabPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.SelectPathTabPage);
            this.tabControl.Controls.Add(this.CopyFilesTabPage);
            this.tabControl.Controls.Add(this.NextStepsTabPage);
            this.tabControl.TabPageMargins.ForceSerialization = true;
            SelectPathTab.TabPage = this.SelectPathTabPage;
            SelectPathTab.Text = "SelectPath";
            CopyFilesTab.TabPage = this.CopyFilesTabPage;
            CopyFilesTab.Text = "CopyFiles";
            NextStepsTab.TabPage = this.NextStepsTabPage;
            NextStepsTab.Text = "NextSteps";
            this.tabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            SelectPathTab,
            CopyFilesTab,
            NextStepsTab});



            this.tabControl.Controls.SetChildIndex(this.NextStepsTabPage, 0);
            this.tabControl.Controls.SetChildIndex(this.CopyFilesTabPage, 0);
            this.tabControl.Controls.SetChildIndex(this.SelectPathTabPage, 0);
            // 
            // SelectPathTabPage
            // 
            this.SelectPathTabPage.Controls.Add(this.PhysicalPathRadioButton);
            this.SelectPathTabPage.Controls.Add(this.VirtualPathRadioButton);
            this.SelectPathTabPage.Controls.Add(this.PhysicalPathGroupBox);
            this.SelectPathTabPage.Controls.Add(this.VirtualPathGroupBox);
            this.SelectPathTabPage.Location = new System.Drawing.Point(-10000, -10000);
            this.SelectPathTabPage.Name = "SelectPathTabPage";
            this.SelectPathTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // PhysicalPath
            // 
            this.PhysicalPathRadioButton.AutoSize = true;
            this.PhysicalPathRadioButton.Location = new System.Drawing.Point(3, 119);
            this.PhysicalPathRadioButton.Name = "PhysicalPathRadioButton";
            this.PhysicalPathRadioButton.Size = new System.Drawing.Size(126, 17);
            this.PhysicalPathRadioButton.TabIndex = 1;
            this.PhysicalPathRadioButton.Text = "Select by Folder Path";
            this.PhysicalPathRadioButton.UseVisualStyleBackColor = true;
            this.PhysicalPathRadioButton.CheckedChanged += new System.EventHandler(this.PhysicalPathRadioButton_CheckedChanged);
            // 
            // VirtualPath
            // 
            this.VirtualPathRadioButton.AutoSize = true;
            this.VirtualPathRadioButton.Checked = true;
            this.VirtualPathRadioButton.Location = new System.Drawing.Point(3, 11);
            this.VirtualPathRadioButton.Name = "VirtualPathRadioButton";
            this.VirtualPathRadioButton.Size = new System.Drawing.Size(154, 17);
            this.VirtualPathRadioButton.TabIndex = 0;
            this.VirtualPathRadioButton.TabStop = true;
            this.VirtualPathRadioButton.Text = "Select by Web Server Path";
            this.VirtualPathRadioButton.UseVisualStyleBackColor = true;
            this.VirtualPathRadioButton.CheckedChanged += new System.EventHandler(this.VirtualPathRadioButton_CheckedChanged);
            // 
            // PhysicalPathGroupBox
            // 
            this.PhysicalPathGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.PhysicalPathGroupBox.Controls.Add(this.PhysicalPathLabel);
            this.PhysicalPathGroupBox.Controls.Add(this.SelectPhysicalPathButton);
            this.PhysicalPathGroupBox.Controls.Add(this.label6);
            this.PhysicalPathGroupBox.Enabled = false;
            this.PhysicalPathGroupBox.Location = new System.Drawing.Point(3, 134);
            this.PhysicalPathGroupBox.Name = "PhysicalPathGroupBox";
            this.PhysicalPathGroupBox.Size = new System.Drawing.Size(590, 103);
            this.PhysicalPathGroupBox.TabIndex = 9;
            this.PhysicalPathGroupBox.TabStop = false;
            // 
            // PhysicalPathLabel
            // 
            this.PhysicalPathLabel.Location = new System.Drawing.Point(81, 50);
            this.PhysicalPathLabel.Name = "PhysicalPathLabel";
            this.PhysicalPathLabel.Size = new System.Drawing.Size(502, 40);
            this.PhysicalPathLabel.TabIndex = 2;
            // 
            // SelectPhysicalPathButton
            // 
            this.SelectPhysicalPathButton.Location = new System.Drawing.Point(7, 20);
            this.SelectPhysicalPathButton.Name = "SelectPhysicalPathButton";
            this.SelectPhysicalPathButton.Size = new System.Drawing.Size(119, 23);
            this.SelectPhysicalPathButton.TabIndex = 0;
            this.SelectPhysicalPathButton.Text = "Select Path";
            this.SelectPhysicalPathButton.UseVisualStyleBackColor = true;
            this.SelectPhysicalPathButton.Click += new System.EventHandler(this.SelectPhysicalPathButton_Click);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(6, 50);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(69, 13);
            this.label6.TabIndex = 0;
            this.label6.Text = "Phyical Path:";
            // 
            // VirtualPathGroupBox
            // 
            this.VirtualPathGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.VirtualPathGroupBox.Controls.Add(this.VirtualDirectoryComboBox);
            this.VirtualPathGroupBox.Controls.Add(this.WebServerComboBox);
            this.VirtualPathGroupBox.Controls.Add(this.label2);
            this.VirtualPathGroupBox.Controls.Add(this.label1);
            this.VirtualPathGroupBox.Location = new System.Drawing.Point(3, 26);
            this.VirtualPathGroupBox.Name = "VirtualPathGroupBox";
            this.VirtualPathGroupBox.Size = new System.Drawing.Size(590, 76);
            this.VirtualPathGroupBox.TabIndex = 8;
            this.VirtualPathGroupBox.TabStop = false;
            // 
            // VirtualDirectoryComboBox
            // 
            this.VirtualDirectoryComboBox.DisplayMember = "Name";
            this.VirtualDirectoryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.VirtualDirectoryComboBox.FormattingEnabled = true;
            this.VirtualDirectoryComboBox.Location = new System.Drawing.Point(123, 46);
            this.VirtualDirectoryComboBox.Name = "VirtualDirectoryComboBox";
            this.VirtualDirectoryComboBox.Size = new System.Drawing.Size(215, 21);
            this.VirtualDirectoryComboBox.TabIndex = 1;
            // 
            // WebServerComboBox
            // 
            this.WebServerComboBox.DisplayMember = "Description";
            this.WebServerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.WebServerComboBox.FormattingEnabled = true;
            this.WebServerComboBox.Location = new System.Drawing.Point(123, 19);
            this.WebServerComboBox.Name = "WebServerComboBox";
            this.WebServerComboBox.Size = new System.Drawing.Size(215, 21);
            this.WebServerComboBox.TabIndex = 0;
            this.WebServerComboBox.SelectedIndexChanged += new System.EventHandler(this.WebServerComboBox_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(6, 49);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(84, 13);
            this.label2.TabIndex = 2;
            this.label2.Text = "Virtual Directory:";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(6, 22);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(111, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Web Server Instance:";
            // 
            // CopyFilesTabPage
            // 
            this.CopyFilesTabPage.Controls.Add(this.btnInstall12);
            this.CopyFilesTabPage.Controls.Add(this.btnInstallPre12);
            this.CopyFilesTabPage.Controls.Add(this.label7);
            this.CopyFilesTabPage.Controls.Add(this.DetailsLabel);
            this.CopyFilesTabPage.Controls.Add(this.label5);
            this.CopyFilesTabPage.Controls.Add(this.CurrentStatusLabel);
            this.CopyFilesTabPage.Controls.Add(this.label4);
            this.CopyFilesTabPage.Controls.Add(this.SelectedPathLabel);
            this.CopyFilesTabPage.Controls.Add(this.label3);

            this.CopyFilesTabPage.Location = new System.Drawing.Point(0, 0);
            this.CopyFilesTabPage.Name = "CopyFilesTabPage";
            this.CopyFilesTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // InstallButton
            // 
            this.btnInstallPre12.Location = new System.Drawing.Point(3, 35);
            this.btnInstallPre12.Name = "btnInstallPre12";
            this.btnInstallPre12.Size = new System.Drawing.Size(174, 23);
            this.btnInstallPre12.TabIndex = 0;
            this.btnInstallPre12.Text = "Install for ACT! v11";
            this.btnInstallPre12.UseVisualStyleBackColor = true;
            this.btnInstallPre12.Click += new System.EventHandler(this.InstallButton_Click);
            // 
            // DetailsLabel
            // 
            this.DetailsLabel.Location = new System.Drawing.Point(51, 120);
            this.DetailsLabel.Name = "DetailsLabel";
            this.DetailsLabel.Size = new System.Drawing.Size(541, 52);
            this.DetailsLabel.TabIndex = 5;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(3, 120);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(42, 13);
            this.label5.TabIndex = 4;
            this.label5.Text = "Details:";
            // 
            // CurrentStatusLabel
            // 
            this.CurrentStatusLabel.AutoSize = true;
            this.CurrentStatusLabel.Location = new System.Drawing.Point(86, 103);
            this.CurrentStatusLabel.Name = "CurrentStatusLabel";
            this.CurrentStatusLabel.Size = new System.Drawing.Size(59, 13);
            this.CurrentStatusLabel.TabIndex = 3;
            this.CurrentStatusLabel.Text = "Not started";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(3, 103);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(77, 13);
            this.label4.TabIndex = 2;
            this.label4.Text = "Current Status:";
            // 
            // SelectedPathLabel
            // 
            this.SelectedPathLabel.Location = new System.Drawing.Point(180, 69);
            this.SelectedPathLabel.Name = "SelectedPathLabel";
            this.SelectedPathLabel.Size = new System.Drawing.Size(422, 27);
            this.SelectedPathLabel.TabIndex = 1;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(3, 69);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(164, 13);
            this.label3.TabIndex = 0;
            this.label3.Text = "Selected ACT! for Web Location:";
            // 
            // NextStepsTabPage
            // 
            this.NextStepsTabPage.Controls.Add(this.NextStepInitialSetupDescriptionLabel);
            this.NextStepsTabPage.Controls.Add(this.InitialSetupNextStepButton);
            this.NextStepsTabPage.Controls.Add(this.NextStepAddSerialNumbersDescriptionLabel);
            this.NextStepsTabPage.Controls.Add(this.AddSerialNumbersButton);
            this.NextStepsTabPage.Location = new System.Drawing.Point(-10000, -10000);
            this.NextStepsTabPage.Name = "NextStepsTabPage";
            this.NextStepsTabPage.Size = new System.Drawing.Size(596, 240);
            // 
            // NextStepInitialSetupDescriptionLabel
            // 
            this.NextStepInitialSetupDescriptionLabel.Location = new System.Drawing.Point(67, 11);
            this.NextStepInitialSetupDescriptionLabel.Name = "NextStepInitialSetupDescriptionLabel";
            this.NextStepInitialSetupDescriptionLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepInitialSetupDescriptionLabel.TabIndex = 5;
            // 
            // InitialSetupNextStepButton
            // 
            this.InitialSetupNextStepButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Setup_Install;
            this.InitialSetupNextStepButton.Location = new System.Drawing.Point(3, 11);
            this.InitialSetupNextStepButton.Name = "InitialSetupNextStepButton";
            this.InitialSetupNextStepButton.Size = new System.Drawing.Size(58, 58);
            this.InitialSetupNextStepButton.TabIndex = 4;
            this.InitialSetupNextStepButton.UseVisualStyleBackColor = true;
            this.InitialSetupNextStepButton.Click += new System.EventHandler(this.InitialSetupNextStepButton_Click);
            // 
            // NextStepAddSerialNumbersDescriptionLabel
            // 
            this.NextStepAddSerialNumbersDescriptionLabel.Location = new System.Drawing.Point(67, 95);
            this.NextStepAddSerialNumbersDescriptionLabel.Name = "NextStepAddSerialNumbersDescriptionLabel";
            this.NextStepAddSerialNumbersDescriptionLabel.Size = new System.Drawing.Size(526, 58);
            this.NextStepAddSerialNumbersDescriptionLabel.TabIndex = 3;
            // 
            // AddSerialNumbersButton
            // 
            this.AddSerialNumbersButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.SecurityLock;
            this.AddSerialNumbersButton.Location = new System.Drawing.Point(3, 95);
            this.AddSerialNumbersButton.Name = "AddSerialNumbersButton";
            this.AddSerialNumbersButton.Size = new System.Drawing.Size(58, 58);
            this.AddSerialNumbersButton.TabIndex = 2;
            this.AddSerialNumbersButton.UseVisualStyleBackColor = true;
            this.AddSerialNumbersButton.Click += new System.EventHandler(this.AddSerialNumbersButton_Click);
            // 
            // webPathBrowserDialog
            // 
            this.webPathBrowserDialog.Description = "Select the physical path of the ACT! for Web folder.";
            this.webPathBrowserDialog.RootFolder = System.Environment.SpecialFolder.MyComputer;
            this.webPathBrowserDialog.ShowNewFolderButton = false;
            // 
            // fileCopyBackgroundWorker
            // 
            this.fileCopyBackgroundWorker.WorkerSupportsCancellation = true;
            this.fileCopyBackgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.fileCopyBackgroundWorker_DoWork);
            this.fileCopyBackgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.fileCopyBackgroundWorker_RunWorkerCompleted);
            // 
            // iisresetBackgroundWorker
            // 
            this.iisresetBackgroundWorker.WorkerSupportsCancellation = true;
            this.iisresetBackgroundWorker.DoWork += new System.ComponentModel.DoWorkEventHandler(this.iisresetBackgroundWorker_DoWork);
            this.iisresetBackgroundWorker.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.iisresetBackgroundWorker_RunWorkerCompleted);
            // 
            // btnInstall12
            // 
            this.btnInstall12.Location = new System.Drawing.Point(183, 35);
            this.btnInstall12.Name = "btnInstall12";
            this.btnInstall12.Size = new System.Drawing.Size(174, 23);
            this.btnInstall12.TabIndex = 6;
            this.btnInstall12.Text = "Install for ACT! v12+";
            this.btnInstall12.UseVisualStyleBackColor = true;
            this.btnInstall12.Click += new System.EventHandler(this.btnInstall12_Click);
            // 
            // label7
            // 
            this.label7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label7.Location = new System.Drawing.Point(3, 19);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(354, 23);
            this.label7.TabIndex = 7;
            this.label7.Text = "Install WelvoVia Designer for Web";
            this.label7.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // InitialSetupForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(620, 400);
            this.Name = "InitialSetupForm";
            this.Load += new System.EventHandler(this.InitialSetupForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.tabControl.ResumeLayout(false);
            this.SelectPathTabPage.ResumeLayout(false);
            this.SelectPathTabPage.PerformLayout();
            this.PhysicalPathGroupBox.ResumeLayout(false);
            this.PhysicalPathGroupBox.PerformLayout();
            this.VirtualPathGroupBox.ResumeLayout(false);
            this.VirtualPathGroupBox.PerformLayout();
            this.CopyFilesTabPage.ResumeLayout(false);
            this.CopyFilesTabPage.PerformLayout();
            this.NextStepsTabPage.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.Button btnInstallPre12;
        private System.ComponentModel.BackgroundWorker fileCopyBackgroundWorker;
        private Infragistics.Win.Misc.UltraLabel NextStepAddSerialNumbersDescriptionLabel;
        private System.Windows.Forms.Button AddSerialNumbersButton;
        private Infragistics.Win.Misc.UltraLabel NextStepInitialSetupDescriptionLabel;
        private System.Windows.Forms.Button InitialSetupNextStepButton;
        private Infragistics.Win.Misc.UltraLabel SelectedPathLabel;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label CurrentStatusLabel;
        private System.Windows.Forms.Label label5;
        private Infragistics.Win.Misc.UltraLabel DetailsLabel;
        private System.ComponentModel.BackgroundWorker iisresetBackgroundWorker;
        private System.Windows.Forms.Button btnInstall12;
        private System.Windows.Forms.Label label7;
    }
}
