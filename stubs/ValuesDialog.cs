// Stand-in for the imaging SDK's adjustment dialogs (BIDlgs.dll): one plain form with a number
// field per value of the adjustment, prefilled with the values the call passed.
namespace ImagingSdkStubs
{
    using System;
    using System.Windows.Forms;

    public class ValuesDialog : Form
    {
        private readonly NumericUpDown[] fields;

        /// <summary>fieldSpec: "Name min max" per value, separated by ';' (names without spaces).</summary>
        public ValuesDialog(string title, string fieldSpec, int[] values)
        {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            string[][] specs = Fields(fieldSpec);
            values = Clamp(fieldSpec, values);
            fields = new NumericUpDown[specs.Length];
            for (int i = 0; i < specs.Length; i++)
            {
                Controls.Add(new Label { Text = specs[i][0], Left = 10, Top = 14 + i * 28, Width = 110 });
                fields[i] = new NumericUpDown { Left = 125, Top = 10 + i * 28, Width = 80, Minimum = int.Parse(specs[i][1]), Maximum = int.Parse(specs[i][2]) };
                fields[i].Value = values[i];
                Controls.Add(fields[i]);
            }
            int top = 14 + specs.Length * 28;
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 30, Top = top, Width = 75 };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 115, Top = top, Width = 75 };
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
            ClientSize = new System.Drawing.Size(220, top + 36);
        }

        /// <summary>The values brought into each field's range.</summary>
        public static int[] Clamp(string fieldSpec, int[] values)
        {
            string[][] specs = Fields(fieldSpec);
            var result = new int[specs.Length];
            for (int i = 0; i < specs.Length; i++)
            {
                result[i] = Math.Max(int.Parse(specs[i][1]), Math.Min(int.Parse(specs[i][2]), values[i]));
            }
            return result;
        }

        private static string[][] Fields(string fieldSpec)
        {
            return fieldSpec.Length == 0 ? new string[0][] : Array.ConvertAll(fieldSpec.Split(';'), f => f.Split(' '));
        }

        /// <summary>The values as the fields hold them.</summary>
        public int[] Values
        {
            get
            {
                return Array.ConvertAll(fields, f => (int)f.Value);
            }
        }
    }
}
