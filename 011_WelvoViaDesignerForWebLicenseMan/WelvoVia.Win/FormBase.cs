using System;
using System.Windows.Forms;

namespace WelvoVia.Win
{
    /// <summary>
    /// Base of the company's program windows. A window that no window manager activates when it
    /// first shows (an X display without one, such as Xvfb) still gets its Activated event then.
    /// </summary>
    public class FormBase : Form
    {
        private bool _activated;

        protected override void OnActivated(EventArgs e)
        {
            _activated = true;
            base.OnActivated(e);
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            if (!_activated)
            {
                this.OnActivated(e);
            }
        }
    }
}
