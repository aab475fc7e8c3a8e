using System;
using System.IO;

namespace WelvoVia.Licensing
{
	public class LicenseFileManager
	{
		#region Class Members
		private static string _licenseSubFolderName = "WelvoVia Results";
		private static string _licenseFileName = "WelvoViaLicenses.tlc";

		private bool _isCustomLicense = false;
		private bool _isDataSetLoaded = false;
		private string _customLicensePath = string.Empty;
		private LicenseDataSet _licenseDataSet = new LicenseDataSet();
		private System.Text.Encoding _encoding = System.Text.Encoding.UTF8;
		private string _encryptionKey = string.Empty;
		private string _defaultLicenseFolder = string.Empty;
		private string _currentLicenseFilePath = string.Empty;

		public const string DefaultExt = "TLC";
		public const string Filter = "WelvoVia Licenses (*.TLC) | *.tlc";
		public const string DialogTitle = "Select WelvoVia Licenses file (TLC)";
		#endregion

		#region Constructors

		public LicenseFileManager(string encryptionKey) : this(encryptionKey, string.Empty) {}

		public LicenseFileManager(string encryptionKey, string customLicensePath)
		{
			// The encryption key comes from a token built on this assembly's full name. Load and
			// Save both use it, so a file must be read by the assembly that wrote it.
			_encryptionKey = new WelvoVia.Utilities.TokenHelper(System.Reflection.Assembly.GetExecutingAssembly().FullName).GetToken();
			_customLicensePath = customLicensePath;
		}
		#endregion

		#region Load

		/// <summary>
		/// Loads the LicenseDataSet at the specified path.
		/// </summary>
		/// <param name="path">Absolute path including file name and extension.</param>
		/// <returns>LicenseDataSet on success; throws on failure.</returns>
		public LicenseDataSet Load(string path)
		{
			return Load(path, string.Empty);
		}

		/// <summary>
		/// Loads the LicenseDataSet at the specified path.
		/// </summary>
		/// <param name="path">Absolute path including file name and extension.</param>
		/// <param name="productName">Name of the product for which to load licenses</param>
		/// <returns>LicenseDataSet on success; throws on failure.</returns>
		public LicenseDataSet Load(string path, string productName)
		{
			FileStream fileStream = null;
			try
			{
				// open the file and wrap it to read it as binary
				fileStream = File.OpenRead(path);
				// The reader overload always closes the reader and its stream, whether it succeeds
				// or fails. Closing the stream again below is a fallback, and any error from it is
				// ignored.
				return Load(new BinaryReader(fileStream, _encoding), productName);
			}
			catch(ArgumentException argEx){throw argEx;}
			catch(PathTooLongException pathTooLongEx){throw pathTooLongEx;}
			catch(DirectoryNotFoundException dirNotFoundEx){throw dirNotFoundEx;}
			catch(UnauthorizedAccessException unauthAccessEx){throw unauthAccessEx;}
			catch(FileNotFoundException fileNotFoundEx){throw fileNotFoundEx;}
			catch(NotSupportedException notSupportedEx){throw notSupportedEx;}
			catch(Exception ex){throw ex;}

			finally
			{
				try
				{
					if(fileStream != null)
						fileStream.Close();
				}
				catch{}
			}
		}

		/// <summary>
		/// Gets the encrypted license information from the binary reader, 
		/// decrypts it, and then loads the license data set.
		/// </summary>
		public LicenseDataSet Load(BinaryReader binaryReader)
		{
			return Load(binaryReader, string.Empty);
		}

		/// <summary>
		/// Reads one length-prefixed string, the exact shape Save writes. Both sides use UTF-8, and
		/// the encodings must stay the same. An empty stream throws EndOfStreamException. The
		/// reader is always closed, even one passed in by the caller.
		/// </summary>
		public LicenseDataSet Load(BinaryReader binaryReader, string productName)
		{
			try
			{
				// read in the encrypted data, decrypt it, and load it into a dataset
				string encryptedData = binaryReader.ReadString();
				
				string plainText = string.Empty;

				// decrypt data
				try
				{
					// Only a successful decrypt and parse replaces the data set and sets the
					// loaded flag. On failure both keep their previous values.
					plainText = WelvoVia.Cryptography.Encryption.Decrypt(encryptedData, _encryptionKey);
					_licenseDataSet = LicenseDataSet.LoadXmlWithExtendedProperties(plainText, productName);
					_isDataSetLoaded = true;
					return _licenseDataSet;
				}
				catch(Exception ex)
				{
					// Any decrypt or XML parse error is wrapped here, with the original kept as
					// the inner exception.
					throw new ApplicationException("An error occurred while decrypting the license file.", ex);
				}
			}
			catch(EndOfStreamException eosEx){throw eosEx;}
			catch(ObjectDisposedException odEx){throw odEx;}
			catch(IOException errEx){throw errEx;}
			finally
			{
				try
				{
					binaryReader.Close();
				}
				catch{}
			}
		}
		#endregion

		#region Save

		/// <summary>
		/// Saves the license data set, encrypted, to a license file
		/// </summary>
		/// <param name="path">The target file path including file name and extension</param>
		public bool Save(string path)
		{
			// indicates success or failure of the save
			bool saved = false;
			
			// initialize our "disposables"
			BinaryWriter bw = BinaryWriter.Null;
			FileStream fileStream = null;
			string encryptedData = null;

			try
			{
				// Returns false only when there is no data set. Every other failure throws.
				if(_licenseDataSet != null)
				{
					string rawData = _licenseDataSet.GetXmlWithExtendedProperties();

					// first, encrypt the data
					try
					{
						// Encrypting before the file is opened means an encryption failure leaves
						// any existing file untouched.
						encryptedData = WelvoVia.Cryptography.Encryption.Encrypt(rawData, _encryptionKey);
					}
					catch(Exception ex)
					{
						throw new ApplicationException("An error occurred while encrypting the license file.", ex);
					}

					// now, write out to the file
					// first make sure the targeted directory exists
					if(!string.IsNullOrEmpty(Path.GetDirectoryName(path)) && !Directory.Exists(Path.GetDirectoryName(path)))
					{
						Directory.CreateDirectory(Path.GetDirectoryName(path));
					}

					// now open it for writing
					fileStream = File.Create(path);
					bw = new BinaryWriter(fileStream);

					// finally, write the encrypted data out to the file
					bw.Write(encryptedData);

					// indicate success
					saved = true;
				}
			}
			catch(ArgumentException argEx){throw argEx;}
			catch(PathTooLongException pathTooLongEx){throw pathTooLongEx;}
			catch(DirectoryNotFoundException dirNotFoundEx){throw dirNotFoundEx;}
			catch(UnauthorizedAccessException unauthAccessEx){throw unauthAccessEx;}
			catch(FileNotFoundException fileNotFoundEx){throw fileNotFoundEx;}
			catch(NotSupportedException notSupportedEx){throw notSupportedEx;}
			catch(Exception ex){throw ex;}

			finally
			{
				// BinaryWriter.Null marks that no writer was created. Closing the writer also
				// closes the file stream.
				if(bw != BinaryWriter.Null)
					try{bw.Close();}catch{}

				if(fileStream != null)
					try{fileStream.Close();}catch{}
			}

			return saved;
		}
		#endregion

		#region Props

		/// <summary>
		/// Gets an intance of the LicenseDataSet associated with this LicenseFileManager
		/// instance.
		/// </summary>
		public LicenseDataSet LicenseDataSet
		{
			get{return _licenseDataSet;}
		}

		/// <summary>
		/// Indicates whether the LicenseDataSet has been loaded.
		/// </summary>
		public bool IsDataSetLoaded
		{
			get{return _isDataSetLoaded;}
		}

		/// <summary>
		/// Gets the default folder used to record licenses
		/// </summary>
		public string DefaultLicenseFolder
		{
			get
			{
				// Computed once and then cached, for example CommonApplicationData\WelvoVia
				// Results.
				if(_defaultLicenseFolder == string.Empty)
					_defaultLicenseFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + Path.DirectorySeparatorChar + _licenseSubFolderName;

				return _defaultLicenseFolder;
			}
		}

		/// <summary>
		/// Gets the current license file. This will either be the default file path or,
		/// if this instance was created with the constructor contains a value parameter
		/// CustomLicensePath, that path and file name combination.
		/// </summary>
		public string CurrentLicenseFilePath
		{
			get
			{
				// A custom path set in the constructor always wins over the default path. Reading
				// this property is also what sets IsCustomLicense.
				if(string.IsNullOrEmpty(_customLicensePath))
				{
					if(string.IsNullOrEmpty(_currentLicenseFilePath))
						_currentLicenseFilePath = DefaultLicensePath;
				}
				else
				{
					_currentLicenseFilePath = _customLicensePath;
					_isCustomLicense = true;
				}

				return _currentLicenseFilePath;
			}
		}

		/// <summary>
		/// Gets the full path and file name where licenses are archived.
		/// </summary>
		public string DefaultLicensePath
		{
			// For example CommonApplicationData\WelvoVia Results\WelvoViaLicenses.tlc.
			get{return DefaultLicenseFolder + Path.DirectorySeparatorChar + _licenseFileName;}
		}

		/// <summary>
		/// Gets whether the path and name of the license archive represent a 
		/// non-default location.
		/// </summary>
		public bool IsCustomLicense
		{
			// Stays false until CurrentLicenseFilePath has been read at least once.
			get{return _isCustomLicense;}
		}
		#endregion
	}
}
