// PLACEHOLDER until issue 3's DnsMX lands; deleted when its branch is merged.
using System.Collections.Generic;
using System.Net;
namespace MailBee.DnsMX
{
	public class DnsServer { public int UdpTimeout { get; set; } }
	public class DnsServerCollection : List<DnsServer>
	{
		public void Autodetect() { Add(new DnsServer()); }
		internal List<IPAddress> LookupMx(string domain) { return domain == "security.test" ? new List<IPAddress> { IPAddress.Loopback } : new List<IPAddress>(); }
	}
}
