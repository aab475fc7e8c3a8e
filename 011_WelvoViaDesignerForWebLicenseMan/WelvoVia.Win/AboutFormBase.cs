/*
 * Fills the about box on load from the attributes of the assembly that defines the concrete form
 * type, and lists every assembly loaded in the application domain. The More/Less button swaps the
 * summary panel for the assembly tab and switches the window between its collapsed size and
 * ExpandedSize.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace WelvoVia.Win
{
    /// <summary>
    /// About box: the logo, the program's product, version, copyright and company, and (More) the
    /// assemblies it has loaded. Derived boxes add their own lines to LessPanel.
    /// </summary>
    public partial class AboutFormBase : FormBase
    {
        /// <summary>
        /// Set on every expand, so Less restores the size the box had just before More was clicked.
        /// </summary>
        private Size _collapsedSize;

        public AboutFormBase()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The size of the box while the assembly information shows.
        /// </summary>
        public Size ExpandedSize { get; set; }

        public Image LogoImage
        {
            get { return this.LogoPictureBox.Image; }
            set { this.LogoPictureBox.Image = value; }
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);

            // GetType gives the most derived form type, so the labels describe that type's
            // assembly, which need not be this one.
            Assembly program = this.GetType().Assembly;
            // A missing attribute yields null, which the conditional access passes on as a null
            // label text.
            this.ProductLabel.Text = Attribute<AssemblyProductAttribute>(program)?.Product;
            this.VersionLabel.Text = "Version " + program.GetName().Version;
            this.CopyrightLabel.Text = Attribute<AssemblyCopyrightAttribute>(program)?.Copyright;
            this.CompanyLabel.Text = Attribute<AssemblyCompanyAttribute>(program)?.Company;
            this.Text = "About " + this.ProductLabel.Text;

            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                this.AssembliesListView.Items.Add(new ListViewItem(new string[] { assembly.GetName().Name, assembly.GetName().Version.ToString() }));
            }
        }

        private static T Attribute<T>(Assembly assembly) where T : System.Attribute
        {
            return (T)System.Attribute.GetCustomAttribute(assembly, typeof(T));
        }

        private void ChangeStateButton_Click(object sender, EventArgs e)
        {
            // A visible summary panel means the box is collapsed now, so this click expands it.
            bool expand = this.LessPanel.Visible;
            if (expand)
            {
                _collapsedSize = this.Size;
            }
            this.Size = expand ? this.ExpandedSize : _collapsedSize;
            this.LessPanel.Visible = !expand;
            this.AssemblyInformationTabControl.Visible = expand;
            this.ChangeStateButton.Text = expand ? "<< &Less" : "&More >>";
        }
    }
}
