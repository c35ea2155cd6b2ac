/*
 * Checks that IpComputer reports this computer's name and loopback subnet, and that a scan started
 * from the form fills the list with the hosts named in the stub hosts file.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace computersLAN.Tests
{
    // Runs inside stubs/lan, whose hosts file names this computer and the other ones.
    public class LanTests
    {
        [Fact]
        public void IdentifiesThisComputerAndItsSubnet()
        {
            IpComputer ip = new IpComputer();
            Assert.Equal("escritorio", ip.NameComputer);
            Assert.Equal("127.0.0", ip.SubnetComputer);
        }

        [Fact]
        public void ScanListsTheNamedHostsOfTheSubnet()
        {
            using (frmPrincipal frm = new frmPrincipal())
            {
                frm.Show();
                Assert.Contains("escritorio", frm.lblComputador.Text);
                Assert.Contains("127.0.0", frm.lblComputador.Text);
                frm.btnScan.PerformClick();
                // The scan runs on a background thread, so this loop pumps messages with DoEvents
                // until the scan finishes or two minutes pass.
                DateTime limite = DateTime.Now.AddSeconds(120);
                // The bar is reset through Invoke after the label says "Concluído!".
                while ((frm.lblMsg.Text != "Concluído!" || frm.pgbScan.Value != 0) && DateTime.Now < limite)
                    Application.DoEvents();
                Assert.Equal("Concluído!", frm.lblMsg.Text);
                Assert.Equal(0, frm.pgbScan.Value);
                // The test expects the scan to set the bar's maximum to 254.
                Assert.Equal(254, frm.pgbScan.Maximum);
                var lista = frm.lstvComputadores.Items.Cast<ListViewItem>().Select(i => i.Text + " " + i.SubItems[1].Text);
                // The items are compared in order, each as its IP followed by the name in
                // capitals.
                Assert.Equal(new[] { "127.0.0.1 ESCRITORIO", "127.0.0.10 RECEPCAO", "127.0.0.20 CONSULTORIO", "127.0.0.30 FINANCEIRO" }, lista);
            }
        }
    }
}
