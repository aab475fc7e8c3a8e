namespace WelvoVia.Licensing {
    using System;
    using System.Data;

    /// <summary>
    /// Typed data set of a licence file: the serial numbers (license, with their seat count), the
    /// ACT! users associated with them (user, by the FK_license_user relation) and the products.
    /// </summary>
    [Serializable]
    [System.ComponentModel.DesignerCategory("code")]
    public partial class LicenseDataSet : DataSet {

        private licenseDataTable tablelicense;
        private userDataTable tableuser;
        private productDataTable tableproduct;

        public LicenseDataSet() {
            this.DataSetName = "LicenseDataSet";
            this.tablelicense = new licenseDataTable();
            this.tableuser = new userDataTable();
            this.tableproduct = new productDataTable();
            this.Tables.Add(this.tablelicense);
            this.Tables.Add(this.tableuser);
            this.Tables.Add(this.tableproduct);
            // Removing a serial number removes the users associated with it.
            this.Relations.Add(new DataRelation("FK_license_user", this.tablelicense.licenseIdColumn, this.tableuser.licenseIdColumn, true));
            this.tablelicense.userCountColumn.Expression = "Count(Child(FK_license_user).userId)";
        }

        public licenseDataTable license {
            get { return this.tablelicense; }
        }

        public userDataTable user {
            get { return this.tableuser; }
        }

        public productDataTable product {
            get { return this.tableproduct; }
        }

        public class licenseDataTable : DataTable {

            internal licenseDataTable() : base("license") {
                this.licenseIdColumn = this.Columns.Add("licenseId", typeof(string));
                this.countColumn = this.Columns.Add("count", typeof(int));
                this.dataSourceTypeColumn = this.Columns.Add("dataSourceType", typeof(int));
                this.expiresColumn = this.Columns.Add("expires", typeof(DateTime));
                this.productIdColumn = this.Columns.Add("productId", typeof(string));
                this.userCountColumn = this.Columns.Add("userCount", typeof(int));
                this.PrimaryKey = new DataColumn[] { this.licenseIdColumn };
            }

            public DataColumn licenseIdColumn { get; private set; }
            public DataColumn countColumn { get; private set; }
            public DataColumn dataSourceTypeColumn { get; private set; }
            public DataColumn expiresColumn { get; private set; }
            public DataColumn productIdColumn { get; private set; }
            public DataColumn userCountColumn { get; private set; }

            public licenseRow NewlicenseRow() {
                return (licenseRow)this.NewRow();
            }

            public void AddlicenseRow(licenseRow row) {
                this.Rows.Add(row);
            }

            protected override DataTable CreateInstance() {
                return new licenseDataTable();
            }

            protected override Type GetRowType() {
                return typeof(licenseRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) {
                return new licenseRow(builder);
            }
        }

        public class userDataTable : DataTable {

            internal userDataTable() : base("user") {
                this.userIdColumn = this.Columns.Add("userId", typeof(string));
                this.nameColumn = this.Columns.Add("name", typeof(string));
                this.databaseColumn = this.Columns.Add("database", typeof(string));
                this.urlColumn = this.Columns.Add("url", typeof(string));
                this.licenseIdColumn = this.Columns.Add("licenseId", typeof(string));
            }

            public DataColumn userIdColumn { get; private set; }
            public DataColumn nameColumn { get; private set; }
            public DataColumn databaseColumn { get; private set; }
            public DataColumn urlColumn { get; private set; }
            public DataColumn licenseIdColumn { get; private set; }

            protected override DataTable CreateInstance() {
                return new userDataTable();
            }
        }

        public class productDataTable : DataTable {

            internal productDataTable() : base("product") {
                this.nameColumn = this.Columns.Add("name", typeof(string));
                this.productIdColumn = this.Columns.Add("productId", typeof(string));
                this.versionColumn = this.Columns.Add("version", typeof(string));
            }

            public DataColumn nameColumn { get; private set; }
            public DataColumn productIdColumn { get; private set; }
            public DataColumn versionColumn { get; private set; }

            public productRow NewproductRow() {
                return (productRow)this.NewRow();
            }

            public void AddproductRow(productRow row) {
                this.Rows.Add(row);
            }

            protected override DataTable CreateInstance() {
                return new productDataTable();
            }

            protected override Type GetRowType() {
                return typeof(productRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) {
                return new productRow(builder);
            }
        }

        public class licenseRow : DataRow {

            internal licenseRow(DataRowBuilder builder) : base(builder) {
            }

            public string licenseId {
                get { return (string)this["licenseId"]; }
                set { this["licenseId"] = value; }
            }

            public int count {
                get { return (int)this["count"]; }
                set { this["count"] = value; }
            }

            public string productId {
                get { return (string)this["productId"]; }
                set { this["productId"] = value; }
            }
        }

        public class productRow : DataRow {

            internal productRow(DataRowBuilder builder) : base(builder) {
            }

            public string name {
                get { return (string)this["name"]; }
                set { this["name"] = value; }
            }

            public string productId {
                get { return (string)this["productId"]; }
                set { this["productId"] = value; }
            }

            public string version {
                get { return (string)this["version"]; }
                set { this["version"] = value; }
            }
        }
    }
}
