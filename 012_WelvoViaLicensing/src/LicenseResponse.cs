/*
 * Serializable holder for a validation flag, a license count and four strings, all exposed through
 * plain get/set properties.
 */
using System;


namespace WelvoVia.Licensing
{
	[Serializable]
	public class LicenseResponse
	{
		/// <summary>
		/// A new instance reads as not validated with a count of 0 and empty strings until set.
		/// </summary>
		private bool _validated = false;
		private int _licenseCount = 0;
		private string _unlockCode = string.Empty;
		private string _productId = string.Empty;
		private string _serialNumber = string.Empty;
		private string _message = string.Empty;

		public bool Validated
		{
			get{return _validated;}
			set{_validated = value;}
		}

		/// <summary>
		/// No range check, so any int, including negative, is stored as given.
		/// </summary>
		public int LicenseCount
		{
			get{return _licenseCount;}
			set{_licenseCount = value;}
		}

		public string UnlockCode
		{
			get{return _unlockCode;}
			set{_unlockCode = value;}
		}

		public string ProductId
		{
			get{return _productId;}
			set{_productId = value;}
		}

		public string SerialNumber
		{
			get{return _serialNumber;}
			set{_serialNumber = value;}
		}
	
		public string Message
		{
			get{return _message;}
			set{_message = value;}
		}
	}
}
