/*
 * Mutable data holder for one user's id, name, database, URL and license id. Each backing field
 * starts as Guid.Empty or the empty string. A new User therefore returns no null strings unless a
 * caller assigns null.
 */
using System;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public class User
    {
        #region Public Properties

        private Guid _userId = Guid.Empty;
        public Guid UserId
        {
            get { return _userId; }
            set { _userId = value; }
        }

        private string _name = string.Empty;
        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        private string _database = string.Empty;
        public string Database
        {
            get { return _database; }
            set { _database = value; }
        }

        private string _url = string.Empty;
        public string Url
        {
            get { return _url; }
            set { _url = value; }
        }

        private string _licenseId = string.Empty;
        public string LicenseId
        {
            get { return _licenseId; }
            set { _licenseId = value; }
        }

        #endregion
    }
}
