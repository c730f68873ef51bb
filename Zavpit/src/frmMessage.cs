/*
 * Builds a fixed-size dialog from a MessageBoxButtons value. The value picks the results, and each
 * result gets a Russian caption and a button that closes the dialog with it. The buttons sit in a
 * bottom row below a label that fills the rest.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Zavpit
{
    /// <summary>
    /// A small dialog with a text and the given buttons; ShowDialog returns the pressed button's
    /// result.
    /// </summary>
    public class frmMessage : Form
    {
        public frmMessage(MessageBoxButtons buttons, string text)
        {
            DialogResult[] results;
            switch (buttons)
            {
                case MessageBoxButtons.OKCancel: results = new[] { DialogResult.OK, DialogResult.Cancel }; break;
                case MessageBoxButtons.AbortRetryIgnore: results = new[] { DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore }; break;
                case MessageBoxButtons.YesNoCancel: results = new[] { DialogResult.Yes, DialogResult.No, DialogResult.Cancel }; break;
                case MessageBoxButtons.YesNo: results = new[] { DialogResult.Yes, DialogResult.No }; break;
                case MessageBoxButtons.RetryCancel: results = new[] { DialogResult.Retry, DialogResult.Cancel }; break;
                // OK and any value not listed above fall back to a single OK button.
                default: results = new[] { DialogResult.OK }; break;
            }
            var captions = new System.Collections.Generic.Dictionary<DialogResult, string> {
                { DialogResult.OK, "ОК" }, { DialogResult.Cancel, "Отмена" }, { DialogResult.Abort, "Прервать" },
                { DialogResult.Retry, "Повтор" }, { DialogResult.Ignore, "Пропустить" }, { DialogResult.Yes, "Да" }, { DialogResult.No, "Нет" } };
            var panel = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
            // The row flows right to left, so adding the results reversed shows them in array
            // order, e.g. Yes, No, Cancel from left to right.
            panel.Controls.AddRange(results.Reverse().Select(r => new Button { Text = captions[r], DialogResult = r }).ToArray());
            Controls.Add(new Label { Text = text, Dock = DockStyle.Fill, Padding = new Padding(8) });
            // The panel is added after the label, so docking gives it the bottom strip first and
            // the label fills what is left.
            Controls.Add(panel);
            Text = "Завпит";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = ShowInTaskbar = false;
            ClientSize = new Size(360, 130);
            Global.SetTotalStyle(this);
        }
    }
}
