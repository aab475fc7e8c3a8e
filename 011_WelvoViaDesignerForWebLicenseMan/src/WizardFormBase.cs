namespace WelvoVia.DesignerForWeb.LicenseManager
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using WelvoVia.Licensing;
	using WelvoVia.Logging;
	using WelvoVia.DesignerForWeb.LicenseManager.Enums;

	/// <summary>
	/// Summary description for WizardForm.
	/// </summary>
	public class WizardFormBase: WelvoVia.Win.LicenseManager.WizardFormBase
	{
		
        #region Data Elements ************************************************
        
        /// <summary>
        /// All Controls contained within the Parent are contained within this 
        /// collection.  This is declared here so we can suspend the parent form until 
        /// all controls are added.
        /// </summary>
        private System.ComponentModel.IContainer components;

		private WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks _task;

		#endregion ***********************************************************
		
		#region Init and Dispose *********************************************

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Designer components are released only on an explicit Dispose, not during
			// finalization; the base class is always given the call so it can clean up its own
			// resources.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WizardFormBase));
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.SuspendLayout();
            // 
            // WizardFormBase
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(620, 400);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "WizardFormBase";
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
         #endregion
		#endregion ***********************************************************

		#region Class Constructors *******************************************

        /// <summary>
		/// Default Constructor.
		/// </summary>
		protected WizardFormBase(WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks task)
		{
            //
            // Required for Win Form Designer support
            //
            InitializeComponent();
            // The base class receives the task as an int, so each overload casts the enum; the int
            // override of SetCurrentTask below casts it back.
            this.SetupForm((int)task);
		}

		/// <summary>
		/// Default Constructor.
		/// </summary>
		protected WizardFormBase(WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks task, bool bypassCancelConfirmation)
		{
			//
			// Required for Win Form Designer support
			//
			InitializeComponent();

            this.SetupForm((int)task, bypassCancelConfirmation);
		}

		/// <summary>
		/// Default Constructor.
		/// </summary>
		protected WizardFormBase(WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks task, bool bypassCancelConfirmation, bool closeOnly)
		{
			//
			// Required for Win Form Designer support
			//
			InitializeComponent();

            this.SetupForm((int)task, bypassCancelConfirmation, closeOnly);
		}

        /// <summary>
        /// Designer Default Constructor.
        /// </summary>
        private WizardFormBase()
        {
            //
            // Required for Win Form Designer support
            //
            InitializeComponent();
        }

		#endregion ***********************************************************

		#region Event Handlers & Overriden Methods ***************************

		#endregion ***********************************************************		


		#region Class Properties *********************************************
        
		protected WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks Task
		{
			get { return _task; }
		}

        /// <summary>
        /// Gets the license data set from the license file.
        /// </summary>
        protected override WelvoVia.Licensing.LicenseDataSet CurrentLicenseDataSet
        {
            // Read from the shared Program instance on every access, so the value always reflects
            // whatever license file is currently loaded rather than a copy taken when the form
            // opened.
            get { return WelvoVia.DesignerForWeb.LicenseManager.Program.LicenseFileManager.LicenseDataSet; }
        }


        /// <summary>
        /// Gets whether the current license file is a custom license file or not.
        /// </summary>
        protected override bool IsCustomLicense
        {
            // Any exception from the license file manager is swallowed and reported as not custom,
            // so callers always get a bool even when no license file could be read.
            get 
            { 
                bool returnValue = false;

                try
                {
                    returnValue = WelvoVia.DesignerForWeb.LicenseManager.Program.LicenseFileManager.IsCustomLicense;
                }
                catch{}
                return returnValue; 
            }
        }


		protected override string CurrentLicenseFilePath
		{
			// Like the data set, the path is read live from the shared license file manager on
			// each access.
			get { return WelvoVia.DesignerForWeb.LicenseManager.Program.LicenseFileManager.CurrentLicenseFilePath; }
		}
        
		
        protected WelvoVia.Logging.LoggingManager LoggingManager
        {
            get { return WelvoVia.DesignerForWeb.LicenseManager.Program.LoggingManager; }
        }

        /// <summary>
        /// Sets the current wizard task and updates the UI, including the 
        /// progress control and visible panels.  Derived classes should call
        /// this method before Init() is called.
        /// </summary>
        /// <param name="task"></param>
        protected void SetCurrentTask(WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks task)
        {
            Image tempImage = null;
            // Every supported task must have a case here and in GetTaskTitle; a task added to the
            // enum without a case throws ApplicationException instead of showing a blank image.
            switch (task)
            {
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.AddSerialNumbers:
                    tempImage = WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.SecurityLock;
                    break;
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.AssociateUsers:
                    tempImage = WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Users;
                    break;
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.InitialSetup:
                    tempImage = WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Setup_Install;
                    break;
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.ViewCurrentAssignments:
                    tempImage = WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.Settings;
                    break;
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.GetHelp:
                    tempImage = WelvoVia.DesignerForWeb.LicenseManager.Properties.Resources.help;
                    break;
                default:
                    throw new System.ApplicationException("An error has occurred. The Task paramter is not supported!");
            }

            // The image is passed alongside the int task so the base class can show it without
            // knowing the Tasks enum or this assembly's resources.
            this.SetCurrentTask((int)task, tempImage);
        }

        /// <summary>
        /// The base class works with plain ints; this override casts back to Tasks so the typed
        /// switch picks the image, which means an int outside the enum reaches the default case and
        /// throws.
        /// </summary>
        protected override void SetCurrentTask(int task)
        {
            this.SetCurrentTask((WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks)task);
        }


        /// <summary>
        /// Returns the title of the specified task.
        /// </summary>
        /// <param name="task"></param>
        /// <returns></returns>
        protected string GetTaskTitle(WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks task)
        {
            // The empty initial value is never returned, since every path either assigns a title
            // or throws.
            string returnValue = string.Empty;
            
            switch (task)
            {
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.AddSerialNumbers:
                    returnValue = Properties.Resources.AddSerialNumbersName;
                    break;
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.AssociateUsers:
                    returnValue = Properties.Resources.AssociateUsersName;
                    break;
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.InitialSetup:
                    returnValue = Properties.Resources.InitialSetupName;
                    break;
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.ViewCurrentAssignments:
                    returnValue = Properties.Resources.ViewCurrentAssignmentsName;
                    break;
                case WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks.GetHelp:
                    // GetHelp uses the long name resource, unlike the other tasks, which use their
                    // plain name.
                    returnValue = Properties.Resources.GetHelpNameLong;
                    break;
                default:
                    throw new System.ApplicationException("An error has occurred. The Task paramter is not supported!");
            }

            return returnValue;
        }


        /// <summary>
        /// Same round trip as SetCurrentTask: the base class asks by int and this override maps it
        /// to the typed switch, so an unknown value throws rather than returning an empty title.
        /// </summary>
        protected override string GetTaskTitle(int task)
        {
            return this.GetTaskTitle((WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks)task);
        }




        /// <summary>
        /// This method defers the call to the Program.SaveLicenseFile() method.  We
        /// do this here because the singleton Program property is not available to 
        /// the WelvoVia.Win assembly (where this base class currently exists).
        /// </summary>
        protected override void CallProgramSaveLicenseFile()
        {
            // Saving goes through Program because the base class in the WelvoVia.Win assembly
            // cannot reach it; overriding this is the only way the base class triggers a save.
            WelvoVia.DesignerForWeb.LicenseManager.Program.SaveLicenseFile();
        }


        /// <summary>
        /// Sets the next step to the specified task.  Overloaded by the 
        /// derived class to provide access to the Tasks enum.
        /// </summary>
        /// <param name="task"></param>
        protected virtual void SetNextStep(WelvoVia.DesignerForWeb.LicenseManager.Enums.Tasks task)
        {
            // Typed wrapper that forwards the enum as an int, the form the base class works with.
            base.SetNextStep((int)task);
        }


        /// <summary>
        /// Kept as an override so derived forms can extend the load behaviour; it currently only
        /// defers to the base handler.
        /// </summary>
        protected override void WizardFormBase_Load(object sender, System.EventArgs e)
        {
            base.WizardFormBase_Load (sender, e);
        }

        #endregion ***********************************************************

    }
}
