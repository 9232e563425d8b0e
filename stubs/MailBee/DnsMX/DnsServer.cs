// Stand-in for the mail component library the Security programs were written against.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using DnsClient;
using DnsClient.Protocol;

namespace MailBee.DnsMX
{
	/// <summary>A DNS server that MX lookups ask.</summary>
	public class DnsServer
	{
		internal DnsServer(IPEndPoint endPoint)
		{
			EndPoint = endPoint;
		}

		internal IPEndPoint EndPoint { get; }

		/// <summary>Milliseconds to wait for this server's answer.</summary>
		public int UdpTimeout { get; set; } = 5000;
	}

	/// <summary>The DNS servers that MX lookups ask, in turn.</summary>
	public class DnsServerCollection : IEnumerable<DnsServer>
	{
		private readonly List<DnsServer> items = new List<DnsServer>();

		/// <summary>
		/// Adds the server named by the environment variable MAILBEE_DNS_SERVER ("host:port"), or
		/// else the machine's resolvers.
		/// </summary>
		public void Autodetect()
		{
			string setting = Environment.GetEnvironmentVariable("MAILBEE_DNS_SERVER");
			if (!string.IsNullOrWhiteSpace(setting))
			{
				string[] parts = setting.Trim().Split(':');
				IPAddress address = Dns.GetHostAddresses(parts[0])[0];
				items.Add(new DnsServer(new IPEndPoint(address, parts.Length > 1 ? int.Parse(parts[1]) : 53)));
				return;
			}
			foreach (NameServer server in NameServer.ResolveNameServers(skipIPv6SiteLocal: true, fallbackToGooglePublicDns: false))
				items.Add(new DnsServer(new IPEndPoint(IPAddress.Parse(server.Address), server.Port)));
		}

		public void Clear()
		{
			items.Clear();
		}

		/// <summary>
		/// The addresses of the domain's mail exchangers, best preference first, each resolved
		/// through the same DNS servers. Empty when the domain has no MX record; a failure to reach
		/// every server throws.
		/// </summary>
		internal List<IPAddress> LookupMx(string domain)
		{
			if (items.Count == 0)
				throw new MailBeeException("No DNS servers are set for the MX lookup of " + domain + ".");
			Exception last = null;
			foreach (DnsServer server in items)
			{
				try
				{
					var client = new LookupClient(new LookupClientOptions(server.EndPoint)
					{
						UseCache = false,
						Timeout = TimeSpan.FromMilliseconds(server.UdpTimeout),
						Retries = 0,
						ThrowDnsErrors = false
					});
					IDnsQueryResponse mx = client.Query(domain, QueryType.MX);
					var addresses = new List<IPAddress>();
					foreach (MxRecord record in mx.Answers.MxRecords().OrderBy(r => r.Preference))
					{
						var known = mx.Additionals.ARecords().Where(a => a.DomainName == record.Exchange).Select(a => a.Address).ToList();
						if (known.Count == 0)
							known = client.Query(record.Exchange, QueryType.A).Answers.ARecords().Select(a => a.Address).ToList();
						addresses.AddRange(known);
					}
					return addresses;
				}
				catch (DnsResponseException ex)
				{
					last = ex;
				}
			}
			throw new MailBeeException("The MX lookup of " + domain + " failed: " + last.Message, last);
		}

		public IEnumerator<DnsServer> GetEnumerator() { return items.GetEnumerator(); }
		IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
	}
}
