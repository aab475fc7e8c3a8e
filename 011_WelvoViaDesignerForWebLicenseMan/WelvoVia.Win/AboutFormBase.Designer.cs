namespace WelvoVia.Win
{
    partial class AboutFormBase
    {
        private void InitializeComponent()
        {
            this.LogoPictureBox = new System.Windows.Forms.PictureBox();
            this.LessPanel = new System.Windows.Forms.Panel();
            this.ProductLabel = new System.Windows.Forms.Label();
            this.VersionLabel = new System.Windows.Forms.Label();
            this.CopyrightLabel = new System.Windows.Forms.Label();
            this.CompanyLabel = new System.Windows.Forms.Label();
            this.AssemblyInformationTabControl = new System.Windows.Forms.TabControl();
            this.AssembliesTabPage = new System.Windows.Forms.TabPage();
            this.AssembliesListView = new System.Windows.Forms.ListView();
            this.OKButton = new System.Windows.Forms.Button();
            this.ChangeStateButton = new System.Windows.Forms.Button();
            this.LessPanel.SuspendLayout();
            this.AssemblyInformationTabControl.SuspendLayout();
            this.AssembliesTabPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // LogoPictureBox
            // 
            this.LogoPictureBox.Location = new System.Drawing.Point(10, 10);
            this.LogoPictureBox.Name = "LogoPictureBox";
            this.LogoPictureBox.Size = new System.Drawing.Size(417, 84);
            this.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            // 
            // LessPanel
            // 
            this.LessPanel.Controls.Add(this.ProductLabel);
            this.LessPanel.Controls.Add(this.VersionLabel);
            this.LessPanel.Controls.Add(this.CopyrightLabel);
            this.LessPanel.Controls.Add(this.CompanyLabel);
            this.LessPanel.Location = new System.Drawing.Point(10, 100);
            this.LessPanel.Name = "LessPanel";
            this.LessPanel.Size = new System.Drawing.Size(417, 193);
            // 
            // ProductLabel
            // 
            this.ProductLabel.AutoSize = true;
            this.ProductLabel.Font = new System.Drawing.Font(System.Drawing.SystemFonts.DefaultFont, System.Drawing.FontStyle.Bold);
            this.ProductLabel.Location = new System.Drawing.Point(4, 4);
            this.ProductLabel.Name = "ProductLabel";
            // 
            // VersionLabel
            // 
            this.VersionLabel.AutoSize = true;
            this.VersionLabel.Location = new System.Drawing.Point(4, 26);
            this.VersionLabel.Name = "VersionLabel";
            // 
            // CopyrightLabel
            // 
            this.CopyrightLabel.AutoSize = true;
            this.CopyrightLabel.Location = new System.Drawing.Point(4, 48);
            this.CopyrightLabel.Name = "CopyrightLabel";
            // 
            // CompanyLabel
            // 
            this.CompanyLabel.AutoSize = true;
            this.CompanyLabel.Location = new System.Drawing.Point(4, 70);
            this.CompanyLabel.Name = "CompanyLabel";
            // 
            // AssemblyInformationTabControl
            // 
            this.AssemblyInformationTabControl.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.AssemblyInformationTabControl.Controls.Add(this.AssembliesTabPage);
            this.AssemblyInformationTabControl.Location = new System.Drawing.Point(10, 100);
            this.AssemblyInformationTabControl.Name = "AssemblyInformationTabControl";
            this.AssemblyInformationTabControl.Size = new System.Drawing.Size(417, 193);
            this.AssemblyInformationTabControl.Visible = false;
            // 
            // AssembliesTabPage
            // 
            this.AssembliesTabPage.Controls.Add(this.AssembliesListView);
            this.AssembliesTabPage.Name = "AssembliesTabPage";
            this.AssembliesTabPage.Text = "Assemblies";
            // 
            // AssembliesListView
            // 
            this.AssembliesListView.Columns.Add("Assembly", 250);
            this.AssembliesListView.Columns.Add("Version", 120);
            this.AssembliesListView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.AssembliesListView.Name = "AssembliesListView";
            this.AssembliesListView.View = System.Windows.Forms.View.Details;
            // 
            // OKButton
            // 
            this.OKButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.OKButton.Location = new System.Drawing.Point(354, 301);
            this.OKButton.Name = "OKButton";
            this.OKButton.Size = new System.Drawing.Size(75, 23);
            this.OKButton.Text = "OK";
            // 
            // ChangeStateButton
            // 
            this.ChangeStateButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ChangeStateButton.Location = new System.Drawing.Point(273, 301);
            this.ChangeStateButton.Name = "ChangeStateButton";
            this.ChangeStateButton.Size = new System.Drawing.Size(75, 23);
            this.ChangeStateButton.Text = "&More >>";
            this.ChangeStateButton.Click += new System.EventHandler(this.ChangeStateButton_Click);
            // 
            // AboutFormBase
            // 
            this.AcceptButton = this.OKButton;
            this.CancelButton = this.OKButton;
            this.ClientSize = new System.Drawing.Size(438, 336);
            this.Controls.Add(this.LogoPictureBox);
            this.Controls.Add(this.LessPanel);
            this.Controls.Add(this.AssemblyInformationTabControl);
            this.Controls.Add(this.OKButton);
            this.Controls.Add(this.ChangeStateButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AboutFormBase";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.LessPanel.ResumeLayout(false);
            this.LessPanel.PerformLayout();
            this.AssembliesTabPage.ResumeLayout(false);
            this.AssemblyInformationTabControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.PictureBox LogoPictureBox;
        private System.Windows.Forms.Label ProductLabel;
        private System.Windows.Forms.Label VersionLabel;
        private System.Windows.Forms.Label CopyrightLabel;
        private System.Windows.Forms.Label CompanyLabel;
        private System.Windows.Forms.TabPage AssembliesTabPage;
        private System.Windows.Forms.ListView AssembliesListView;
        protected System.Windows.Forms.Panel LessPanel;
        protected System.Windows.Forms.TabControl AssemblyInformationTabControl;
        protected System.Windows.Forms.Button OKButton;
        protected System.Windows.Forms.Button ChangeStateButton;
    }
}
