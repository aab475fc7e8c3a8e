/*
 * Entry point of the license manager. It starts logging, optionally lets the user pick a license
 * file through the /o argument, and builds the shared LicenseFileManager. It then loads that file,
 * or creates and saves a new one, before showing MenuForm. Other code reaches the manager through
 * the static LicenseFileManager field and persists changes through SaveLicenseFile. Those calls
 * are only valid after Initialize has assigned the manager.
 */
using System;
using System.Windows.Forms;
using WelvoVia.Logging;
using WelvoVia.Licensing;
using System.Reflection;
using WelvoVia.Utilities;
using System.IO;
using System.Diagnostics;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    static class Program
    {
        #region Command line arguments

        private const string OpenCustomLicenseFileArgument = "/o";

        #endregion

        #region Public Variables

        /// <summary>
        /// Stays null until Initialize runs, and every load or save helper dereferences it.
        /// </summary>
        public static LicenseFileManager LicenseFileManager;

        #endregion

        #region Private Variables

        private static LoggingManager _loggingManager;

        #endregion

        #region Properties

        public static LoggingManager LoggingManager
        {
            get
            {
                if (_loggingManager == null)
                {
                    string userName = string.Empty;
                    
                    if(!string.IsNullOrEmpty(Environment.UserDomainName))
                    {
                        userName = string.Concat(Environment.UserDomainName, Path.DirectorySeparatorChar, Environment.UserName);
                    }
                    else
                    {
                        userName = Environment.UserName;
                    }

                    _loggingManager = new LoggingManager(userName);
                }

                return _loggingManager;
            }
        }

        #endregion

        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            string logMarker = "--------------------------------";
            
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            LoggingManager.LogEvent(logMarker, "Application Started", TraceEventType.Information);

            string customLicensePath = string.Empty;

            // Each /o shows the file dialog again, so the last choice wins. If the dialog is
            // cancelled, FileName is empty and the path stays empty.
            foreach (string arg in args)
            {
                if (arg == OpenCustomLicenseFileArgument)
                {
                    //Open up dialog and set path.
                    OpenFileDialog openLicenseFileDialog = new OpenFileDialog();
                    openLicenseFileDialog.DefaultExt = "TLC";
                    openLicenseFileDialog.Filter = "WelvoVia Licenses (*.TLC) | *.tlc";
                    openLicenseFileDialog.Title = "Select WelvoVia Licenses file (TLC)";
                    openLicenseFileDialog.ShowDialog();

                    customLicensePath = openLicenseFileDialog.FileName;

                    LoggingManager.LogEvent("Using custom specified License File", "Path: " + customLicensePath, TraceEventType.Information);
                }
            }

            Initialize(customLicensePath);

            Application.Run(new MenuForm());

            LoggingManager.LogEvent(logMarker, "Application Ended", TraceEventType.Information);
        }

        private static void Initialize(string customLicensePath)
        {            
            // The token is derived from the namespace of the first type the entry assembly
            // reports.
            TokenHelper tokenHelper = new TokenHelper(Assembly.GetEntryAssembly().GetTypes()[0].Namespace);


            LicenseFileManager = new LicenseFileManager(tokenHelper.GetToken(), customLicensePath);
            
            // Loading has to follow the manager's construction, because LoadLicenseFile reads
            // CurrentLicenseFilePath from it.
            LoadLicenseFile();
        }

        public static void LoadLicenseFile()
        {
            LoggingManager.LogEvent("Attempting to load existing License File", "Path: " + LicenseFileManager.CurrentLicenseFilePath, TraceEventType.Information);

            // Only a missing file triggers creation of a new one. An existing file that fails to
            // load is logged, not rethrown, and the application keeps running.
            if (File.Exists(LicenseFileManager.CurrentLicenseFilePath))
            {
                try
                {
                    LicenseFileManager.Load(LicenseFileManager.CurrentLicenseFilePath, "designerforweb");
                    LoggingManager.LogEvent("Successfully loaded existing License File", "Path: " + LicenseFileManager.CurrentLicenseFilePath, TraceEventType.Information);
                }
                catch(Exception ex)
                {
                    LoggingManager.LogEvent("Erorr loading existing Licensing File.", ex.ToString(), TraceEventType.Error);
                }
            }
            else
            {
                LoggingManager.LogEvent("Existing license file not found.", "Initializing new License file. Existing license file not found (" + LicenseFileManager.CurrentLicenseFilePath + "). Initializing new file.", TraceEventType.Information);
                InitializeLicnseFile();
            }
        }

        public static void SaveLicenseFile()
        {
            try
            {
                LoggingManager.LogEvent("Attempting to save License File", "Path: " + LicenseFileManager.CurrentLicenseFilePath, TraceEventType.Information);

                LicenseFileManager.Save(LicenseFileManager.CurrentLicenseFilePath);

                LoggingManager.LogEvent("Successfully saved License File", "Path: " + LicenseFileManager.CurrentLicenseFilePath, TraceEventType.Information);
            }
            catch (Exception ex)
            {
                LoggingManager.LogEvent("Failure saving License File", ex.ToString(), TraceEventType.Error);
                // Rethrows after logging so that callers, including InitializeLicnseFile, see the
                // failure.
                throw ex;
            }
        }

        public static void InitializeLicnseFile()
        {
            #region Initilize License File Product

            // A new file starts with a single product row whose name, id and version come from the
            // project resources. It is saved at once to CurrentLicenseFilePath.
            LicenseDataSet.productRow newProduct = LicenseFileManager.LicenseDataSet.product.NewproductRow();

            newProduct.name = Properties.Resources.ProductName;
            newProduct.productId = Properties.Resources.ProductId;
            newProduct.version = Properties.Resources.ProductVersion;

            LicenseFileManager.LicenseDataSet.product.AddproductRow(newProduct);

            #endregion

            try
            {
                SaveLicenseFile();
            }
            catch(Exception ex)
            {
                LoggingManager.LogEvent("Error initializing License File", ex.ToString(), TraceEventType.Error);
                // A save failure is logged twice, once by SaveLicenseFile and once here, and then
                // propagates out of LoadLicenseFile.
                throw ex;
            }
        }
    }
}
