/*
 * Holds three settings together: Act database credentials, a serial number and a flag for
 * including inactive entries. Each one is stored through a plain property with no checks. The
 * starting values are null credentials, an empty serial number and false.
 */
using System.Windows.Forms;
using Act.Framework;
using WelvoVia.Logging.Business;
using WelvoVia.Win.LicenseManager;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public class ActUsersHelper
    {
        /// <summary>
        /// Stays null until a caller sets ActDatabaseCredentials, and no member here checks it.
        /// </summary>
        private ActDatabaseCredentials _actDatabaseCredentials = null;
        private string _serialNumber = string.Empty;
        private bool _includeInactive = false;

        public ActDatabaseCredentials ActDatabaseCredentials
        {
            get
            {
                return _actDatabaseCredentials;
            }
            set
            {
                _actDatabaseCredentials = value;
            }
        }
        public string SerialNumber
        {
            get
            {
                return _serialNumber;
            }
            set
            {
                _serialNumber = value;
            }
        }
    
        public bool IncludeInactive
        {
            get
            {
                return _includeInactive;
            }
            set
            {
                _includeInactive = value;
            }
        }

        public ActUsersHelper()
        {
        }
    }
}
