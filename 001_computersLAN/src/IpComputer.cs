/*
 * Gets the local host name and turns its IPv4 address into a three-part subnet prefix, which
 * serves as the base for scanning the last octet.
 */
using System.Net;
using System.Net.Sockets;

namespace computersLAN
{
    class IpComputer
    {
        public string NameComputer { get;  private set; }
        public  string SubnetComputer { get; private set; }
        public IpComputer()
        {
            this.NameComputer = Dns.GetHostName();

            IPHostEntry TheHost = Dns.GetHostEntry(NameComputer);

            // With several IPv4 addresses the last one listed wins; with none, SubnetComputer
            // stays null.
            foreach (IPAddress addr in TheHost.AddressList)
            {
                if (addr.AddressFamily == AddressFamily.InterNetwork)
                {
                    string[] str = addr.ToString().Replace(".", " ").Split();
                    this.SubnetComputer = str[0] + "." + str[1] + "." + str[2];
                }
            }
        }
    }
}
