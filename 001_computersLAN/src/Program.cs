/*
 * Starts the Windows Forms application with visual styles and shows the network form.
 */
using System;
using System.Windows.Forms;

namespace computersLAN
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.Run(new frmPrincipal());
        }
    }
}
