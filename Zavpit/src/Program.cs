using System;
using System.Windows.Forms;

namespace Zavpit
{
    static class Program
    {
        /// <summary>
        /// Opens the plan file named on the command line, or starts a new plan.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.Run(new frmZavpit(args.Length > 0 ? args[0] : null));
        }
    }
}
