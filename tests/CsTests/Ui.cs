using System;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace CsTests
{
    /// <summary>
    /// Drives modal windows as a user would (as tests/VbTests/Ui.vb): a timer on the test's thread
    /// hands each step the newest open form; a step returns true once it has done its part. Forms
    /// still open after the time limit are closed so that a broken job fails instead of hanging.
    /// </summary>
    public static class Ui
    {
        public static void Drive(Action start, params Func<Form, bool>[] steps)
        {
            int done = 0;
            DateTime began = DateTime.Now;
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                Form f = TopForm();
                if (done < steps.Length && f != null && steps[done](f))
                {
                    done++;
                }
                else if ((DateTime.Now - began).TotalSeconds > 30 && f != null)
                {
                    f.Close();
                }
            };
            timer.Start();
            try
            {
                start();
            }
            finally
            {
                timer.Dispose();
            }
            Assert.Equal(steps.Length, done);
        }

        /// <summary>The newest visible form, message boxes included.</summary>
        public static Form TopForm()
        {
            for (int i = Application.OpenForms.Count - 1; i >= 0; i--)
            {
                if (Application.OpenForms[i].Visible)
                {
                    return Application.OpenForms[i];
                }
            }
            return null;
        }

        /// <summary>A step that answers a message box whose text holds the given words.</summary>
        public static Func<Form, bool> Answer(string words)
        {
            return f =>
            {
                FieldInfo field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                if (field == null)
                {
                    return false;
                }
                Assert.Contains(words, (string)field.GetValue(f));
                f.DialogResult = DialogResult.OK;
                return true;
            };
        }

        /// <summary>
        /// A step that clicks the button with that text on a form of type T. The click comes after
        /// the step, so the windows it opens are the next steps' to answer.
        /// </summary>
        public static Func<Form, bool> Click<T>(string buttonText, Action<T> prepare = null) where T : Form
        {
            return f =>
            {
                if (!(f is T))
                {
                    return false;
                }
                prepare?.Invoke((T)f);
                Button button = FindButton(f, buttonText);
                f.BeginInvoke((Action)button.PerformClick);
                return true;
            };
        }

        public static Button FindButton(Control parent, string text)
        {
            foreach (Control c in parent.Controls)
            {
                if (c is Button && c.Text.Replace("&", "") == text)
                {
                    return (Button)c;
                }
                Button inner = FindButton(c, text);
                if (inner != null)
                {
                    return inner;
                }
            }
            return null;
        }

        /// <summary>A step that answers a file dialog with the path, then Open or Save.</summary>
        public static Func<Form, bool> ChooseFile(string path)
        {
            return f =>
            {
                FieldInfo owner = f.GetType().GetField("owner", BindingFlags.NonPublic | BindingFlags.Instance);
                var dialog = owner == null ? null : owner.GetValue(f) as FileDialog;
                if (dialog == null)
                {
                    return false;
                }
                Field<ComboBox>(dialog, "fileNameComboBox").Text = path;
                Field<Button>(dialog, "openSaveButton").PerformClick();
                return true;
            };
        }

        /// <summary>A private field of the owner (or of a base type).</summary>
        public static T Field<T>(object owner, string name)
        {
            Type type = owner.GetType();
            while (type.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance) == null)
            {
                type = type.BaseType;
            }
            return (T)type.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }
    }
}
