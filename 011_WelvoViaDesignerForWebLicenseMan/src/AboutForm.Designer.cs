namespace WelvoVia.DesignerForWeb.LicenseManager
{
    partial class AboutForm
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.ViewLogLinkLabel = new System.Windows.Forms.LinkLabel();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.websiteLinkLabel = new System.Windows.Forms.LinkLabel();
            this.supportLinkLabel = new System.Windows.Forms.LinkLabel();
            this.label1 = new System.Windows.Forms.Label();
            this.blogLinkLabel = new System.Windows.Forms.LinkLabel();
            this.LessPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // LessPanel
            // 
            this.LessPanel.Controls.Add(this.label1);
            this.LessPanel.Controls.Add(this.blogLinkLabel);
            this.LessPanel.Controls.Add(this.ViewLogLinkLabel);
            this.LessPanel.Controls.Add(this.label3);
            this.LessPanel.Controls.Add(this.label2);
            this.LessPanel.Controls.Add(this.websiteLinkLabel);
            this.LessPanel.Controls.Add(this.supportLinkLabel);
            this.LessPanel.Size = new System.Drawing.Size(417, 193);
            this.LessPanel.Controls.SetChildIndex(this.supportLinkLabel, 0);
            this.LessPanel.Controls.SetChildIndex(this.websiteLinkLabel, 0);
            this.LessPanel.Controls.SetChildIndex(this.label2, 0);
            this.LessPanel.Controls.SetChildIndex(this.label3, 0);
            this.LessPanel.Controls.SetChildIndex(this.ViewLogLinkLabel, 0);
            this.LessPanel.Controls.SetChildIndex(this.blogLinkLabel, 0);
            this.LessPanel.Controls.SetChildIndex(this.label1, 0);
            // 
            // OKButton
            // 
            this.OKButton.Location = new System.Drawing.Point(354, 301);
            // 
            // ChangeStateButton
            // 
            this.ChangeStateButton.Location = new System.Drawing.Point(273, 301);
            // 
            // AssemblyInformationTabControl
            // 
            this.AssemblyInformationTabControl.Size = new System.Drawing.Size(417, 193);
            // 
            // ViewLogLinkLabel
            // 
            this.ViewLogLinkLabel.AutoSize = true;
            this.ViewLogLinkLabel.Location = new System.Drawing.Point(72, 167);
            this.ViewLogLinkLabel.Name = "ViewLogLinkLabel";
            this.ViewLogLinkLabel.Size = new System.Drawing.Size(178, 13);
            this.ViewLogLinkLabel.TabIndex = 23;
            this.ViewLogLinkLabel.TabStop = true;
            this.ViewLogLinkLabel.Text = "View WelvoVia License Manager Log";
            this.ViewLogLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.ViewLogLinkLabel_LinkClicked);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(4, 149);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(49, 13);
            this.label3.TabIndex = 22;
            this.label3.Text = "Website:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(4, 111);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(47, 13);
            this.label2.TabIndex = 21;
            this.label2.Text = "Support:";
            // 
            // websiteLinkLabel
            // 
            this.websiteLinkLabel.AutoSize = true;
            this.websiteLinkLabel.Location = new System.Drawing.Point(72, 149);
            this.websiteLinkLabel.Name = "websiteLinkLabel";
            this.websiteLinkLabel.Size = new System.Drawing.Size(66, 13);
            this.websiteLinkLabel.TabIndex = 20;
            this.websiteLinkLabel.TabStop = true;
            this.websiteLinkLabel.Text = "websiteHere";
            this.websiteLinkLabel.VisitedLinkColor = System.Drawing.Color.Blue;
            this.websiteLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.websiteLinkLabel_LinkClicked);
            // 
            // supportLinkLabel
            // 
            this.supportLinkLabel.AutoSize = true;
            this.supportLinkLabel.Location = new System.Drawing.Point(72, 111);
            this.supportLinkLabel.Name = "supportLinkLabel";
            this.supportLinkLabel.Size = new System.Drawing.Size(90, 13);
            this.supportLinkLabel.TabIndex = 19;
            this.supportLinkLabel.TabStop = true;
            this.supportLinkLabel.Text = "supportEmailHere";
            this.supportLinkLabel.VisitedLinkColor = System.Drawing.Color.Blue;
            this.supportLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.supportLinkLabel_LinkClicked);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(4, 130);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(70, 13);
            this.label1.TabIndex = 25;
            this.label1.Text = "Add-On Blog:";
            // 
            // blogLinkLabel
            // 
            this.blogLinkLabel.AutoSize = true;
            this.blogLinkLabel.Location = new System.Drawing.Point(72, 130);
            this.blogLinkLabel.Name = "blogLinkLabel";
            this.blogLinkLabel.Size = new System.Drawing.Size(63, 13);
            this.blogLinkLabel.TabIndex = 24;
            this.blogLinkLabel.TabStop = true;
            this.blogLinkLabel.Text = "blogUrlHere";
            this.blogLinkLabel.VisitedLinkColor = System.Drawing.Color.Blue;
            this.blogLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.blogLinkLabel_LinkClicked);
            // 
            // AboutForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.ClientSize = new System.Drawing.Size(438, 336);
            this.ExpandedSize = new System.Drawing.Size(580, 460);
            this.Name = "AboutForm";
            this.LessPanel.ResumeLayout(false);
            this.LessPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.LinkLabel ViewLogLinkLabel;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.LinkLabel websiteLinkLabel;
        private System.Windows.Forms.LinkLabel supportLinkLabel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.LinkLabel blogLinkLabel;
    }
}
