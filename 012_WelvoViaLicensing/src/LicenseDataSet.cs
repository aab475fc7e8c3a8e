namespace WelvoVia.Licensing {
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;

    public partial class LicenseDataSet {

        /// <summary>
        /// True once the file holds a serial number (one the licence server validated when it was
        /// added): users can then be associated with it and the assignments viewed.
        /// </summary>
        public bool CanAddDesignerForWebLicenses {
            get { return this.license.Select().Length > 0; }
        }

        /// <summary>
        /// Shows only the users of this serial number in views bound to the user table.
        /// </summary>
        public void FilterDesignerUsersByLicense(string licenseId) {
            this.user.DefaultView.RowFilter = LicenseFilter(licenseId);
        }

        public List<DataRow> GetDesignerForWebUsersForLicense(string licenseId) {
            return new List<DataRow>(this.user.Select(LicenseFilter(licenseId)));
        }

        /// <summary>
        /// The seats of the serial number not yet taken by a user (0 for an unknown serial number).
        /// </summary>
        public int GetUnusedLicenses(string licenseId) {
            licenseRow row = (licenseRow)this.license.Rows.Find(licenseId);
            if (row == null || row.RowState == DataRowState.Deleted) {
                return 0;
            }
            return row.count - this.GetDesignerForWebUsersForLicense(licenseId).Count;
        }

        /// <summary>
        /// Associates the ACT! user with the serial number; refused when no seat is left.
        /// </summary>
        public void AddUser(string licenseId, string database, string name, string userId) {
            if (this.GetUnusedLicenses(licenseId) <= 0) {
                throw new ApplicationException("There are no licenses left for Serial Number " + licenseId + ".");
            }
            DataRow row = this.user.NewRow();
            row[this.user.userIdColumn] = userId;
            row[this.user.nameColumn] = name;
            row[this.user.databaseColumn] = database;
            row[this.user.licenseIdColumn] = licenseId;
            this.user.Rows.Add(row);
        }

        /// <summary>
        /// The data set as XML with its schema (which carries the extended properties).
        /// </summary>
        public string GetXmlWithExtendedProperties() {
            StringWriter writer = new StringWriter();
            this.WriteXml(writer, XmlWriteMode.WriteSchema);
            return writer.ToString();
        }

        /// <summary>
        /// Reads the data of XML written by GetXmlWithExtendedProperties into a new data set (which
        /// has the typed schema). With a product name, only the serial numbers of that product are
        /// kept: those whose product's name, without spaces, holds it.
        /// </summary>
        public static LicenseDataSet LoadXmlWithExtendedProperties(string xml, string productName) {
            LicenseDataSet dataSet = new LicenseDataSet();
            dataSet.ReadXml(new StringReader(xml), XmlReadMode.IgnoreSchema);
            if (!string.IsNullOrEmpty(productName)) {
                foreach (licenseRow row in dataSet.license.Select()) {
                    if (!IsProduct(dataSet, Convert.ToString(row[dataSet.license.productIdColumn]), productName)) {
                        row.Delete();
                    }
                }
            }
            dataSet.AcceptChanges();
            return dataSet;
        }

        private static bool IsProduct(LicenseDataSet dataSet, string productId, string productName) {
            foreach (productRow product in dataSet.product.Select(string.Format("productId = '{0}'", productId.Replace("'", "''")))) {
                if (product.name.Replace(" ", string.Empty).IndexOf(productName, StringComparison.OrdinalIgnoreCase) >= 0) {
                    return true;
                }
            }
            return false;
        }

        private static string LicenseFilter(string licenseId) {
            return string.Format("licenseId = '{0}'", licenseId.Replace("'", "''"));
        }
    }
}
