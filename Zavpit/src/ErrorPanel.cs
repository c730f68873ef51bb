using System;
using System.Drawing;
using System.Windows.Forms;

namespace Zavpit
{
    /// <summary>
    /// Shows an error's message; hidden until there is one.
    /// </summary>
    public class ErrorPanel : UserControl
    {
        readonly Label message = new Label { Dock = DockStyle.Fill, ForeColor = Color.DarkRed };

        public ErrorPanel()
        {
            Controls.Add(message);
        }

        public void PrintError(Exception e)
        {
            message.Text = e.Message;
            Visible = true;
        }
    }
}
