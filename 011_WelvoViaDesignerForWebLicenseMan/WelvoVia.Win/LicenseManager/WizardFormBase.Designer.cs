namespace WelvoVia.Win.LicenseManager
{
    partial class WizardFormBase
    {
        private void InitializeComponent()
        {
            this.HeaderPanel = new System.Windows.Forms.Panel();
            this.TaskPictureBox = new System.Windows.Forms.PictureBox();
            this.TaskTitleLabel = new System.Windows.Forms.Label();
            this.InstructionsLabel = new InstructionsTextLabel();
            this.tabControl = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ButtonPanel = new System.Windows.Forms.Panel();
            this.WaitPanel = new System.Windows.Forms.Panel();
            this.WaitProgressBar = new System.Windows.Forms.ProgressBar();
            this.StatusLabel = new System.Windows.Forms.Label();
            this.CustomLicenseLabel = new System.Windows.Forms.Label();
            this.BackButton = new System.Windows.Forms.Button();
            this.NextButton = new System.Windows.Forms.Button();
            this.WizardCancelButton = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.HeaderPanel.SuspendLayout();
            this.ButtonPanel.SuspendLayout();
            this.WaitPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // HeaderPanel
            // 
            this.HeaderPanel.BackColor = System.Drawing.SystemColors.Window;
            this.HeaderPanel.Controls.Add(this.TaskPictureBox);
            this.HeaderPanel.Controls.Add(this.TaskTitleLabel);
            this.HeaderPanel.Controls.Add(this.InstructionsLabel);
            this.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.HeaderPanel.Name = "HeaderPanel";
            this.HeaderPanel.Size = new System.Drawing.Size(620, 104);
            // 
            // TaskPictureBox
            // 
            this.TaskPictureBox.Location = new System.Drawing.Point(12, 12);
            this.TaskPictureBox.Name = "TaskPictureBox";
            this.TaskPictureBox.Size = new System.Drawing.Size(48, 48);
            this.TaskPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            // 
            // TaskTitleLabel
            // 
            this.TaskTitleLabel.AutoSize = true;
            this.TaskTitleLabel.Font = new System.Drawing.Font("Verdana", 11F, System.Drawing.FontStyle.Bold);
            this.TaskTitleLabel.Location = new System.Drawing.Point(70, 10);
            this.TaskTitleLabel.Name = "TaskTitleLabel";
            // 
            // InstructionsLabel
            // 
            this.InstructionsLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.InstructionsLabel.Location = new System.Drawing.Point(70, 34);
            this.InstructionsLabel.Name = "InstructionsLabel";
            this.InstructionsLabel.Size = new System.Drawing.Size(538, 66);
            // 
            // tabControl
            // 
            this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl.Name = "tabControl";
            this.tabControl.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Wizard;
            this.tabControl.SelectedTabChanged += new Infragistics.Win.UltraWinTabControl.UltraTabControl.SelectedTabChangedEventHandler(this.tabControl_SelectedTabChanged);
            // 
            // ButtonPanel
            // 
            this.ButtonPanel.Controls.Add(this.WaitPanel);
            this.ButtonPanel.Controls.Add(this.StatusLabel);
            this.ButtonPanel.Controls.Add(this.CustomLicenseLabel);
            this.ButtonPanel.Controls.Add(this.BackButton);
            this.ButtonPanel.Controls.Add(this.NextButton);
            this.ButtonPanel.Controls.Add(this.WizardCancelButton);
            this.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ButtonPanel.Name = "ButtonPanel";
            this.ButtonPanel.Size = new System.Drawing.Size(620, 50);
            // 
            // WaitPanel
            // 
            this.WaitPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.WaitPanel.Controls.Add(this.WaitProgressBar);
            this.WaitPanel.Location = new System.Drawing.Point(12, 6);
            this.WaitPanel.Name = "WaitPanel";
            this.WaitPanel.Size = new System.Drawing.Size(100, 14);
            this.WaitPanel.Visible = false;
            // 
            // WaitProgressBar
            // 
            this.WaitProgressBar.Dock = System.Windows.Forms.DockStyle.Fill;
            this.WaitProgressBar.Name = "WaitProgressBar";
            this.WaitProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            // 
            // StatusLabel
            // 
            this.StatusLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.StatusLabel.Location = new System.Drawing.Point(118, 6);
            this.StatusLabel.Name = "StatusLabel";
            this.StatusLabel.Size = new System.Drawing.Size(490, 14);
            // 
            // CustomLicenseLabel
            // 
            this.CustomLicenseLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.CustomLicenseLabel.AutoSize = true;
            this.CustomLicenseLabel.Font = new System.Drawing.Font("Tahoma", 6.75F);
            this.CustomLicenseLabel.Location = new System.Drawing.Point(3, 34);
            this.CustomLicenseLabel.Name = "CustomLicenseLabel";
            this.CustomLicenseLabel.Visible = false;
            // 
            // BackButton
            // 
            this.BackButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.BackButton.Location = new System.Drawing.Point(371, 22);
            this.BackButton.Name = "BackButton";
            this.BackButton.Size = new System.Drawing.Size(75, 23);
            this.BackButton.Text = "< &Back";
            this.BackButton.Click += new System.EventHandler(this.BackButton_Click);
            // 
            // NextButton
            // 
            this.NextButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.NextButton.Location = new System.Drawing.Point(452, 22);
            this.NextButton.Name = "NextButton";
            this.NextButton.Size = new System.Drawing.Size(75, 23);
            this.NextButton.Text = "&Next >";
            this.NextButton.Click += new System.EventHandler(this.NextButton_Click);
            // 
            // WizardCancelButton
            // 
            this.WizardCancelButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.WizardCancelButton.Location = new System.Drawing.Point(533, 22);
            this.WizardCancelButton.Name = "WizardCancelButton";
            this.WizardCancelButton.Size = new System.Drawing.Size(75, 23);
            this.WizardCancelButton.Text = "Cancel";
            this.WizardCancelButton.Click += new System.EventHandler(this.WizardCancelButton_Click);
            // 
            // WizardFormBase
            // 
            this.AcceptButton = this.NextButton;
            this.ClientSize = new System.Drawing.Size(620, 400);
            this.Controls.Add(this.tabControl);
            this.Controls.Add(this.ButtonPanel);
            this.Controls.Add(this.HeaderPanel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "WizardFormBase";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Load += new System.EventHandler(this.WizardFormBase_Load);
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.HeaderPanel.ResumeLayout(false);
            this.HeaderPanel.PerformLayout();
            this.WaitPanel.ResumeLayout(false);
            this.ButtonPanel.ResumeLayout(false);
            this.ButtonPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Panel HeaderPanel;
        private System.Windows.Forms.PictureBox TaskPictureBox;
        private System.Windows.Forms.Label TaskTitleLabel;
        private System.Windows.Forms.Panel ButtonPanel;
        private System.Windows.Forms.Panel WaitPanel;
        private System.Windows.Forms.ProgressBar WaitProgressBar;
        private System.Windows.Forms.Label StatusLabel;
        private System.Windows.Forms.Label CustomLicenseLabel;
        private System.Windows.Forms.Button BackButton;
        private System.Windows.Forms.Button NextButton;
        private System.Windows.Forms.Button WizardCancelButton;
        protected System.Windows.Forms.Label InstructionsLabel;
        protected Infragistics.Win.UltraWinTabControl.UltraTabControl tabControl;
    }
}
