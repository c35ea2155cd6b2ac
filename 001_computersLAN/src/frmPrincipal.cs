/*
 * Builds the main window, which shows this computer's name and subnet, a scan button, a progress
 * bar, an IP and name list, and a message label. Each click starts a background thread that builds
 * a Scan for the subnet and hands it the bar, list and label to update.
 */
using System.Threading;
using System.Windows.Forms;

namespace computersLAN
{
    class frmPrincipal : Form
    {
        internal Label lblComputador = new Label { Dock = DockStyle.Top };
        internal Button btnScan = new Button { Text = "Escanear rede", Dock = DockStyle.Top };
        internal ProgressBar pgbScan = new ProgressBar { Dock = DockStyle.Top };
        internal ListView lstvComputadores = new ListView { View = View.Details, Dock = DockStyle.Fill };
        internal Label lblMsg = new Label { Dock = DockStyle.Bottom, Height = 40 };

        public frmPrincipal()
        {
            IpComputer ip = new IpComputer();
            Text = "Computadores da rede";
            ClientSize = new System.Drawing.Size(420, 380);
            lblComputador.Text = "Computador: " + ip.NameComputer + "   Rede: " + ip.SubnetComputer;
            lstvComputadores.Columns.Add("IP", 150);
            lstvComputadores.Columns.Add("Nome", 250);
            // Docking is laid out in reverse add order, so the list is added first and fills the
            // space left by the top and bottom controls.
            Controls.AddRange(new Control[] { lstvComputadores, pgbScan, btnScan, lblComputador, lblMsg });
            btnScan.Click += delegate
            {
                // IsBackground lets the process exit while a scan is still running.
                new Thread(() => new Scan(ip.SubnetComputer, pgbScan, lstvComputadores, lblMsg)) { IsBackground = true }.Start();
            };
        }
    }
}
