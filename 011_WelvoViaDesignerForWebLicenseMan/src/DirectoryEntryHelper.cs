/*
 * Wraps an ADSI DirectoryEntry and exposes its name, server comment and physical path as strings.
 * Each property getter reads the entry on every call and swallows any exception. On failure it
 * returns the last value it read successfully, or the empty string if none was ever read.
 */
using System;
using System.Linq;
using System.DirectoryServices;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public class DirectoryEntryHelper
    {
        private DirectoryEntry _directoryEntry;
        public DirectoryEntry DirectoryEntry
        {
            get { return _directoryEntry; }
        }

        #region Private Variables

        private string _description = string.Empty;
        private string _physicalPath = string.Empty;
        private string _name = string.Empty;

        #endregion

        #region Public Properties

        public string Description
        {
            get
            {
                try
                {
                    // Throws, and so keeps the previous value, when the entry has no ServerComment
                    // value.
                    _description = this.DirectoryEntry.Properties["ServerComment"].Value.ToString();
                }
                catch
                {
                }

                return _description;
            }
        }

        public string PhysicalPath
        {
            get
            {
                try
                {
                    string pathString = "Path";

                    // An entry without its own Path takes its path from the parent's Path plus its
                    // own name. For example, a parent Path of C:\Sites and the name App give
                    // C:\Sites\App.
                    if (!this.DirectoryEntry.Properties.Contains(pathString))
                    {                        
                        _physicalPath = string.Concat(this.DirectoryEntry.Parent.Properties[pathString].Value.ToString(), System.IO.Path.DirectorySeparatorChar, this.DirectoryEntry.Name);
                    }
                    else
                    {
                        _physicalPath = this.DirectoryEntry.Properties[pathString].Value.ToString();
                    }

                }
                catch
                {
                }

                return _physicalPath;
            }
        }

        public string Name
        {
            get
            {
                try
                {
                    _name = DirectoryEntry.Name;
                }
                catch
                {
                }

                return _name;
            }
        }

        #endregion

        #region Constructors
        
        public DirectoryEntryHelper(DirectoryEntry directoryEntry)
        {
            _directoryEntry = directoryEntry;
        }
        #endregion
    }
}
