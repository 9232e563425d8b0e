// PLACEHOLDER until issue 3's DnsMX lands; deleted when its branch is merged.
using System.Collections.Generic;
namespace MailBee.DnsMX
{
	public class DnsServer { public int UdpTimeout { get; set; } }
	public class DnsServerCollection : List<DnsServer>
	{
		public void Autodetect() { Add(new DnsServer()); }
		internal string[] GetMxHosts(string domain) { return domain == "security.test" ? new[] { "127.0.0.1" } : new string[0]; }
	}
}
