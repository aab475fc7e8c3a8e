/*
 * Fills the About dialog, built on a shared base form, with support, website and blog links from
 * the resource strings, and shows a log link only when a log path is found. OnLoad sets the link
 * texts and the stored log path, and each click handler then passes a resource string or that path
 * to Process.Start.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using WelvoVia.Logging.Business;
using System.Configuration;
using WelvoVia.DesignerForWeb.LicenseManager.Properties;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public partial class AboutForm : WelvoVia.Win.AboutFormBase
    {
        private string _logFilePath = string.Empty;

        public AboutForm()
            : base()
        {
            this.InitializeComponent();
        }

        protected override void OnLoad(EventArgs e)
        {
            // The base form loads first, and then the link texts below replace the placeholder
            // texts from the designer.
            base.OnLoad(e);

            // bind controls to resource file
            this.supportLinkLabel.Text = Resources.SupportEmail;
            this.websiteLinkLabel.Text = Resources.Website;
            this.blogLinkLabel.Text = Resources.BlogUrl;

            // configure log file
            _logFilePath = Program.LoggingManager.GetLogFilePath(ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath, Path.GetDirectoryName(Application.ExecutablePath));
            // The path is looked up from the executable's own configuration file and folder, and a
            // null or empty result hides the log link.
            if (!string.IsNullOrEmpty(_logFilePath))
            {
                this.ViewLogLinkLabel.Visible = true;
            }
            else
            {
                this.ViewLogLinkLabel.Visible = false;
            }
        }

        // Go to the website when link is clicked.
        private void websiteLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Process.Start(Resources.Website);
        }

        // Email to support when link is clicked.
        private void supportLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Process.Start(Resources.EmailLinkPrefix + Resources.SupportEmail);
        }

        private void blogLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Process.Start(Resources.BlogUrl);
        }

        // Show log file
        private void ViewLogLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            if (!string.IsNullOrEmpty(_logFilePath))
            {
                Process.Start(_logFilePath);
            }
        }
    }
}
