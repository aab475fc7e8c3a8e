/*
 * Holds the user name, password, database name, path and a verified flag for an Act database
 * connection, with a text form that hides any non-empty password.
 */
namespace WelvoVia.DesignerForWeb.LicenseManager
{
	public class ActDatabaseCredentials
	{
        public ActDatabaseCredentials() { }
		/// <summary>
		/// Fields start as empty strings, but the setters accept null without a check.
		/// </summary>
		private string _username= string.Empty;
		private string _password= string.Empty;
		private string _database= string.Empty;
        private string _path = string.Empty;
		/// <summary>
		/// Stays false until a caller sets it, since nothing in this class tests the connection.
		/// </summary>
		private bool _connectionVerified = false;

		public string Username
		{
			get { return _username; }
			set { _username = value; }
		}
		public string Password
		{
			get { return _password; }
			set { _password = value; }
		}
		public string Database
		{
			get { return _database; }
			set { _database = value; }
		}
        public string Path
        {
            get { return _path; }
            set { _path = value; }
        }

		public bool ConnectionVerified
		{
			get { return _connectionVerified; }
			set { _connectionVerified = value; }
		}

        public override string ToString()
        {
             // A non-empty password always prints as eight asterisks whatever its length, so "abc"
             // gives "********", while an empty or null password prints as nothing.
             return "Act Database Credentials  -  Database: " +Database +"; Path: " +Path +"; Username: " +Username +"; Password: " +(string.IsNullOrEmpty(Password) ? Password : "********")+";";
            
        }
	}
}
