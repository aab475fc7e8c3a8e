/*
 * Serializable holder for a serial number, computer name and product name, each defaulting to an
 * empty string.
 */
using System;

namespace WelvoVia.Licensing
{
	[Serializable]
	public class LicenseRequest
	{
		private string _serialNumber = string.Empty;
		private string _computerName = string.Empty;
		private string _productName = string.Empty;

		public string SerialNumber
		{
			get{return _serialNumber;}
			set{_serialNumber = value;}
		}

		public string ComputerName
		{
			get{return _computerName;}
			set{_computerName = value;}
		}

		public string ProductName
		{
			get{return _productName;}
			set{_productName = value;}
		}

		public LicenseRequest()
		{
		}

		/// <summary>
		/// Assigns through the properties, so a null argument is stored as null and replaces the
		/// empty-string default.
		/// </summary>
		public LicenseRequest(string serialNumber, string computerName, string productName)
		{
			SerialNumber = serialNumber;
			ComputerName = computerName;
			ProductName = productName;
		}

	}
}
