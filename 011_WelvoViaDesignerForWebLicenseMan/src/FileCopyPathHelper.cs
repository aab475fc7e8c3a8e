/*
 * Holds a set of settable strings: a version value, a registry path name, a registry key name, a
 * source path, an executing path and a log file name. It has no behaviour of its own; callers set
 * and read the values.
 */
using System.ComponentModel;
using System.Security;
using System.Security.Cryptography;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public class FileCopyPathHelper
    {       
        /// <summary>
        /// Auto-property with no initializer, so it is null until set, unlike the other five
        /// properties.
        /// </summary>
        public string actVersion { get; set; }
        public string DesignerRegistryPathName { get { return designerRegistryPathName; } set { designerRegistryPathName = value; } }
        public string InstallPathRegistryKeyName { get { return installPathRegistryKeyName; } set { installPathRegistryKeyName = value; } }
        public string DesignerForWebSourcePath { get { return designerForWebSourcePath; } set { designerForWebSourcePath = value; } }
        public string ExecutingPath { get { return executingPath; } set { executingPath = value; } }
        public string InitialSetupLogFileName { get { return initialSetupLogFileName; } set { initialSetupLogFileName = value; } }        

        /// <summary>
        /// Each backing field starts as an empty string, so reading a property before it is set
        /// gives "" rather than null.
        /// </summary>
        private string designerRegistryPathName = string.Empty;
        private string installPathRegistryKeyName = string.Empty;
        private string designerForWebSourcePath = string.Empty;
        private string executingPath = string.Empty;
        private string initialSetupLogFileName = string.Empty;
    }
}
