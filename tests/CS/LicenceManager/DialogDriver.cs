using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace WelvoVia.Tests.CS.LicenceManager;

/// <summary>
/// Answers the windows a job opens while a test runs it on this thread: each new form is handed to
/// the test's handler, and message boxes are recorded and answered.
/// </summary>
public sealed class DialogDriver : IDisposable
{
    private readonly Timer poll = new() { Interval = 100 };
    private readonly HashSet<Form> seen = new();
    private readonly Action<Form> onForm;

    /// <summary>The texts of the message boxes shown, in order.</summary>
    public readonly List<string> Messages = new();

    /// <summary>The button that closes the message boxes.</summary>
    public DialogResult Answer { get; set; } = DialogResult.OK;

    public DialogDriver(Action<Form> onForm = null)
    {
        this.onForm = onForm;
        poll.Tick += Poll_Tick;
        poll.Start();
    }

    private void Poll_Tick(object sender, EventArgs e)
    {
        foreach (var f in Application.OpenForms.Cast<Form>().ToList())
        {
            if (!f.Visible || !seen.Add(f)) continue;
            var text = f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
            if (text != null)
            {
                Messages.Add((string)text.GetValue(f));
                f.DialogResult = Answer;
            }
            else
            {
                onForm?.Invoke(f);
            }
        }
    }

    /// <summary>Pumps messages until the condition holds or the time runs out.</summary>
    public static bool WaitFor(Func<bool> condition, int seconds = 30)
    {
        var until = DateTime.Now.AddSeconds(seconds);
        while (!condition())
        {
            if (DateTime.Now > until) return false;
            Application.DoEvents();
            System.Threading.Thread.Sleep(20);
        }
        return true;
    }

    /// <summary>Types the path into a file dialog's name box and clicks Open or Save.</summary>
    public static void ChooseFile(Form fileDialog, string path)
    {
        All(fileDialog).OfType<ComboBox>().First(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
        All(fileDialog).OfType<Button>().First(b => b.Text.Replace("&", "") is "Open" or "Save").PerformClick();
    }

    /// <summary>The control of that name anywhere on the form.</summary>
    public static T Find<T>(Control form, string name) where T : Control
    {
        return (T)All(form).First(c => c.Name == name);
    }

    private static IEnumerable<Control> All(Control parent)
    {
        foreach (Control c in parent.Controls)
        {
            yield return c;
            foreach (var child in All(c)) yield return child;
        }
    }

    public void Dispose()
    {
        poll.Stop();
        poll.Dispose();
    }
}
