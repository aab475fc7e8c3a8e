namespace WelvoVia.DesignerForWeb.LicenseManager
{
    partial class MenuForm : WelvoVia.Win.FormBase, WelvoVia.Win.LicenseManager.Interfaces.IMenuForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Button InitialSetupButton;
        private System.Windows.Forms.Button AddSerialNumbersButton;
        private System.Windows.Forms.Button AssociateUsersButton;
        private System.Windows.Forms.Button ViewCurrentAssignmentsButton;
        private System.Windows.Forms.Button GetHelpButton;
        private System.Windows.Forms.Button ExitButton;
        private Infragistics.Win.UltraWinToolTip.UltraToolTipManager ultraToolTip;
        private System.Windows.Forms.Button AboutButton;
        private Infragistics.Win.Misc.UltraLabel InitialSetupLabel;
        private Infragistics.Win.Misc.UltraLabel AboutLabel;
        private Infragistics.Win.Misc.UltraLabel GetHelpLabel;
        private Infragistics.Win.Misc.UltraLabel ViewCurrentAssignmentsLabel;
        private Infragistics.Win.Misc.UltraLabel AssociateUsersLabel;
        private Infragistics.Win.Misc.UltraLabel AddSerialNumbersLabel;
        private System.Windows.Forms.Label CustomLicensePathLabel;
        private System.Windows.Forms.Label CustomLicenseLabel;
        private Infragistics.Win.Misc.UltraLabel ExportToExcelLabel;
        private System.Windows.Forms.Button ExportToExcelButton;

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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MenuForm));
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            this.ViewCurrentAssignmentsButton = new System.Windows.Forms.Button();
            this.AssociateUsersButton = new System.Windows.Forms.Button();
            this.AddSerialNumbersButton = new System.Windows.Forms.Button();
            this.InitialSetupButton = new System.Windows.Forms.Button();
            this.GetHelpButton = new System.Windows.Forms.Button();
            this.ExitButton = new System.Windows.Forms.Button();
            this.ultraToolTip = new Infragistics.Win.UltraWinToolTip.UltraToolTipManager(this.components);
            this.AboutButton = new System.Windows.Forms.Button();
            this.InitialSetupLabel = new Infragistics.Win.Misc.UltraLabel();
            this.AddSerialNumbersLabel = new Infragistics.Win.Misc.UltraLabel();
            this.AssociateUsersLabel = new Infragistics.Win.Misc.UltraLabel();
            this.ViewCurrentAssignmentsLabel = new Infragistics.Win.Misc.UltraLabel();
            this.GetHelpLabel = new Infragistics.Win.Misc.UltraLabel();
            this.AboutLabel = new Infragistics.Win.Misc.UltraLabel();
            this.CustomLicenseLabel = new System.Windows.Forms.Label();
            this.CustomLicensePathLabel = new System.Windows.Forms.Label();
            this.ExportToExcelLabel = new Infragistics.Win.Misc.UltraLabel();
            this.ExportToExcelButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // ViewCurrentAssignmentsButton
            // 
            this.ViewCurrentAssignmentsButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Settings;
            this.ViewCurrentAssignmentsButton.Location = new System.Drawing.Point(234, 12);
            this.ViewCurrentAssignmentsButton.Name = "ViewCurrentAssignmentsButton";
            this.ViewCurrentAssignmentsButton.Size = new System.Drawing.Size(58, 58);
            this.ViewCurrentAssignmentsButton.TabIndex = 3;
            this.ViewCurrentAssignmentsButton.UseVisualStyleBackColor = true;
            this.ViewCurrentAssignmentsButton.Click += new System.EventHandler(this.ViewCurrentAssignmentsButton_Click);
            // 
            // AssociateUsersButton
            // 
            this.AssociateUsersButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.AssociateUsersButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Users;
            this.AssociateUsersButton.Location = new System.Drawing.Point(160, 12);
            this.AssociateUsersButton.Name = "AssociateUsersButton";
            this.AssociateUsersButton.Size = new System.Drawing.Size(58, 58);
            this.AssociateUsersButton.TabIndex = 2;
            this.AssociateUsersButton.UseVisualStyleBackColor = true;
            this.AssociateUsersButton.Click += new System.EventHandler(this.AssociateUsersButton_Click);
            // 
            // AddSerialNumbersButton
            // 
            this.AddSerialNumbersButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.SecurityLock;
            this.AddSerialNumbersButton.Location = new System.Drawing.Point(86, 12);
            this.AddSerialNumbersButton.Name = "AddSerialNumbersButton";
            this.AddSerialNumbersButton.Size = new System.Drawing.Size(58, 58);
            this.AddSerialNumbersButton.TabIndex = 1;
            this.AddSerialNumbersButton.UseVisualStyleBackColor = true;
            this.AddSerialNumbersButton.Click += new System.EventHandler(this.AddSerialNumbersButton_Click);
            // 
            // InitialSetupButton
            // 
            this.InitialSetupButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Setup_Install;
            this.InitialSetupButton.Location = new System.Drawing.Point(12, 12);
            this.InitialSetupButton.Name = "InitialSetupButton";
            this.InitialSetupButton.Size = new System.Drawing.Size(58, 58);
            this.InitialSetupButton.TabIndex = 0;
            this.InitialSetupButton.UseVisualStyleBackColor = true;
            this.InitialSetupButton.Click += new System.EventHandler(this.InitialSetupButton_Click);
            // 
            // GetHelpButton
            // 
            this.GetHelpButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.help;
            this.GetHelpButton.Location = new System.Drawing.Point(382, 12);
            this.GetHelpButton.Name = "GetHelpButton";
            this.GetHelpButton.Size = new System.Drawing.Size(58, 58);
            this.GetHelpButton.TabIndex = 5;
            this.GetHelpButton.UseVisualStyleBackColor = true;
            this.GetHelpButton.Click += new System.EventHandler(this.GetHelpButton_Click);
            // 
            // ExitButton
            // 
            this.ExitButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ExitButton.Location = new System.Drawing.Point(439, 121);
            this.ExitButton.Name = "ExitButton";
            this.ExitButton.Size = new System.Drawing.Size(75, 23);
            this.ExitButton.TabIndex = 7;
            this.ExitButton.Text = "E&xit";
            this.ExitButton.UseVisualStyleBackColor = true;
            this.ExitButton.Click += new System.EventHandler(this.ExitButton_Click);
            // 
            // ultraToolTip
            // 
            this.ultraToolTip.ContainingControl = this;
            this.ultraToolTip.ToolTipImage = Infragistics.Win.ToolTipImage.Warning;
            // 
            // AboutButton
            // 
            this.AboutButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.info;
            this.AboutButton.Location = new System.Drawing.Point(456, 12);
            this.AboutButton.Name = "AboutButton";
            this.AboutButton.Size = new System.Drawing.Size(58, 58);
            this.AboutButton.TabIndex = 6;
            this.AboutButton.UseVisualStyleBackColor = true;
            this.AboutButton.Click += new System.EventHandler(this.AboutButton_Click);
            // 
            // InitialSetupLabel
            // 
            appearance4.TextHAlignAsString = "Center";
            this.InitialSetupLabel.Appearance = appearance4;
            this.InitialSetupLabel.Font = new System.Drawing.Font("Verdana", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.InitialSetupLabel.Location = new System.Drawing.Point(12, 76);
            this.InitialSetupLabel.Name = "InitialSetupLabel";
            this.InitialSetupLabel.Size = new System.Drawing.Size(58, 53);
            this.InitialSetupLabel.TabIndex = 8;
            // 
            // AddSerialNumbersLabel
            // 
            appearance5.TextHAlignAsString = "Center";
            this.AddSerialNumbersLabel.Appearance = appearance5;
            this.AddSerialNumbersLabel.Font = new System.Drawing.Font("Verdana", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.AddSerialNumbersLabel.Location = new System.Drawing.Point(86, 76);
            this.AddSerialNumbersLabel.Name = "AddSerialNumbersLabel";
            this.AddSerialNumbersLabel.Size = new System.Drawing.Size(58, 53);
            this.AddSerialNumbersLabel.TabIndex = 9;
            // 
            // AssociateUsersLabel
            // 
            appearance6.TextHAlignAsString = "Center";
            this.AssociateUsersLabel.Appearance = appearance6;
            this.AssociateUsersLabel.Font = new System.Drawing.Font("Verdana", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.AssociateUsersLabel.Location = new System.Drawing.Point(160, 76);
            this.AssociateUsersLabel.Name = "AssociateUsersLabel";
            this.AssociateUsersLabel.Size = new System.Drawing.Size(58, 53);
            this.AssociateUsersLabel.TabIndex = 10;
            // 
            // ViewCurrentAssignmentsLabel
            // 
            appearance7.TextHAlignAsString = "Center";
            this.ViewCurrentAssignmentsLabel.Appearance = appearance7;
            this.ViewCurrentAssignmentsLabel.Font = new System.Drawing.Font("Verdana", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ViewCurrentAssignmentsLabel.Location = new System.Drawing.Point(234, 76);
            this.ViewCurrentAssignmentsLabel.Name = "ViewCurrentAssignmentsLabel";
            this.ViewCurrentAssignmentsLabel.Size = new System.Drawing.Size(58, 53);
            this.ViewCurrentAssignmentsLabel.TabIndex = 11;
            // 
            // GetHelpLabel
            // 
            appearance8.TextHAlignAsString = "Center";
            this.GetHelpLabel.Appearance = appearance8;
            this.GetHelpLabel.Font = new System.Drawing.Font("Verdana", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.GetHelpLabel.Location = new System.Drawing.Point(382, 76);
            this.GetHelpLabel.Name = "GetHelpLabel";
            this.GetHelpLabel.Size = new System.Drawing.Size(58, 53);
            this.GetHelpLabel.TabIndex = 12;
            // 
            // AboutLabel
            // 
            appearance9.TextHAlignAsString = "Center";
            this.AboutLabel.Appearance = appearance9;
            this.AboutLabel.Font = new System.Drawing.Font("Verdana", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.AboutLabel.Location = new System.Drawing.Point(456, 76);
            this.AboutLabel.Name = "AboutLabel";
            this.AboutLabel.Size = new System.Drawing.Size(58, 39);
            this.AboutLabel.TabIndex = 13;
            // 
            // CustomLicenseLabel
            // 
            this.CustomLicenseLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.CustomLicenseLabel.AutoSize = true;
            this.CustomLicenseLabel.Font = new System.Drawing.Font("Tahoma", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CustomLicenseLabel.Location = new System.Drawing.Point(3, 146);
            this.CustomLicenseLabel.Name = "CustomLicenseLabel";
            this.CustomLicenseLabel.Size = new System.Drawing.Size(37, 11);
            this.CustomLicenseLabel.TabIndex = 14;
            this.CustomLicenseLabel.Text = "License:";
            this.CustomLicenseLabel.Visible = false;
            // 
            // CustomLicensePathLabel
            // 
            this.CustomLicensePathLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.CustomLicensePathLabel.AutoSize = true;
            this.CustomLicensePathLabel.Font = new System.Drawing.Font("Tahoma", 6.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CustomLicensePathLabel.Location = new System.Drawing.Point(39, 146);
            this.CustomLicensePathLabel.Name = "CustomLicensePathLabel";
            this.CustomLicensePathLabel.Size = new System.Drawing.Size(0, 11);
            this.CustomLicensePathLabel.TabIndex = 15;
            this.CustomLicensePathLabel.Visible = false;
            // 
            // ExportToExcelLabel
            // 
            appearance10.TextHAlignAsString = "Center";
            this.ExportToExcelLabel.Appearance = appearance10;
            this.ExportToExcelLabel.Font = new System.Drawing.Font("Verdana", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ExportToExcelLabel.Location = new System.Drawing.Point(308, 76);
            this.ExportToExcelLabel.Name = "ExportToExcelLabel";
            this.ExportToExcelLabel.Size = new System.Drawing.Size(58, 53);
            this.ExportToExcelLabel.TabIndex = 17;
            // 
            // ExportToExcelButton
            // 
            this.ExportToExcelButton.Image = global::WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.ExportExcel;
            this.ExportToExcelButton.Location = new System.Drawing.Point(308, 12);
            this.ExportToExcelButton.Name = "ExportToExcelButton";
            this.ExportToExcelButton.Size = new System.Drawing.Size(58, 58);
            this.ExportToExcelButton.TabIndex = 4;
            this.ExportToExcelButton.UseVisualStyleBackColor = true;
            this.ExportToExcelButton.Click += new System.EventHandler(this.ExportToExcelButton_Click);
            // 
            // MenuForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(525, 162);
            this.Controls.Add(this.ExportToExcelLabel);
            this.Controls.Add(this.ExportToExcelButton);
            this.Controls.Add(this.CustomLicensePathLabel);
            this.Controls.Add(this.CustomLicenseLabel);
            this.Controls.Add(this.AboutLabel);
            this.Controls.Add(this.GetHelpLabel);
            this.Controls.Add(this.ViewCurrentAssignmentsLabel);
            this.Controls.Add(this.AssociateUsersLabel);
            this.Controls.Add(this.AddSerialNumbersLabel);
            this.Controls.Add(this.InitialSetupLabel);
            this.Controls.Add(this.AboutButton);
            this.Controls.Add(this.ExitButton);
            this.Controls.Add(this.GetHelpButton);
            this.Controls.Add(this.ViewCurrentAssignmentsButton);
            this.Controls.Add(this.AssociateUsersButton);
            this.Controls.Add(this.AddSerialNumbersButton);
            this.Controls.Add(this.InitialSetupButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "MenuForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "WelvoVia License Manager";
            this.Load += new System.EventHandler(this.MenuForm_Load);
            this.Activated += new System.EventHandler(this.MenuForm_Activated);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
