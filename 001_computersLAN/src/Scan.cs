/*
 * Pings each address from .1 to .254 under a three-part prefix, one at a time with a 900 ms
 * timeout, and lists the hosts that answer and whose name resolves. The constructor does all the
 * work synchronously, so it blocks its caller. UI updates go through SetControlPropertyValue or
 * Invoke, so the scan can run on a worker thread. The progress bar follows the last octet scanned
 * and is reset to zero at the end.
 */
using System;
using System.Net;
using System.Windows.Forms;
using System.Net.NetworkInformation;
using System.Reflection;

namespace computersLAN
{
    class Scan
    {
        private delegate void SetControlValueCallback(Control oControl, string propName, object propValue);
        public Scan(string subnet, ProgressBar pgb, ListView lstv,  Label msg)
        {
            SetControlPropertyValue(pgb, "Maximum", 254);
            SetControlPropertyValue(pgb, "Value", 0);
            SetControlPropertyValue(msg, "Text", "Aguarde...");
            // The loop stops before 255, so the .0 network and .255 broadcast addresses of a /24
            // are skipped.
            for (int i = 1; i < 255; i++)
            {
                string ip = "."+i.ToString();
               
                                                   
                    PingReply r;
                  
                    using (Ping p = new Ping())
                        r = p.Send(subnet+ip, 900);

                    SetControlPropertyValue(msg, "Text", "Aguarde..." + Environment.NewLine + "Scanning: "
                        + subnet + ip);
                    if (r.Status == IPStatus.Success)
                    {
                        // Hosts that reply but fail the reverse DNS lookup throw here and are
                        // silently left out of the list.
                        try
                        {

                            IPAddress HostIP = IPAddress.Parse(subnet + ip);
                            IPHostEntry HostEntry = Dns.GetHostEntry(HostIP);

                            lstv.Invoke(new Action(() => lstv.Items.Add(new ListViewItem(new string[] { HostIP.ToString(), HostEntry.HostName.ToUpper() }))));
                           

                        }
                        catch { }
                    }
                    SetControlPropertyValue(pgb, "Value", i);

            }
            SetControlPropertyValue(msg, "Text", "Concluído!");
            SetControlPropertyValue(pgb, "Value", 0);
        }
        /// <summary>
        /// When called off the UI thread it re-invokes itself there through the delegate. Otherwise
        /// it uses reflection to set every public property whose name matches propName, ignoring
        /// case.
        /// </summary>
        private void SetControlPropertyValue(Control oControl, string propName, object propValue)
        {
            if (oControl.InvokeRequired)
            {
                SetControlValueCallback
                    d = new SetControlValueCallback(SetControlPropertyValue);
                oControl.Invoke(d, new object[] { oControl, propName, propValue });
            }
            else
            {
                Type t = oControl.GetType();
                PropertyInfo[] props = t.GetProperties();
                foreach (PropertyInfo p in props)
                {
                    if (p.Name.ToUpper() == propName.ToUpper())
                    {
                        p.SetValue(oControl, propValue, null);
                    }
                }
            }
        }
    }
}
