/*
 * Resolves the server name with the system resolver, points the LumiSoft client at the first
 * address returned with caching off, and asks that server for the A record of the same name.
 * ReplyTime includes both lookups. Finding no address, or a failed connection, becomes ALERT_ERROR
 * with the message.
 */
using System;
using System.Net;
using LumiSoft.Net.Dns.Client;

namespace ZALTETIX.Common {
	/// <summary>
	/// Checks that a DNS server answers queries for its own name.
	/// </summary>
	public sealed class lumisoft_DNS {
		public static MonitorResponse Check(string URL) {
			MonitorResponse response = new MonitorResponse();
			Dns_Client client = new Dns_Client();
			try {
				int start = Environment.TickCount;
				IPHostEntry hostEntry = System.Net.Dns.GetHostEntry(URL);
				if (hostEntry.AddressList.Length > 0) {
					// DnsServers and UseDnsCache are static, so these settings apply to every
					// Dns_Client in the process.
					Dns_Client.DnsServers = new string[] { hostEntry.AddressList[0].ToString() };
					Dns_Client.UseDnsCache = false;
					DnsServerResponse dnsResponse = client.Query(URL, QTYPE.A);
					if (!dnsResponse.ConnectionOk)
						throw new Exception("DNS server not responding.");
				} else {
					throw new Exception("Invalid server name.");
				}
				int end = Environment.TickCount;
				response.ReplyTime = end - start;
				response.StatusCode = StatusCode.OK;
				response.StatusDescription = "+OK";
			} catch (Exception ex) {
				response.StatusCode = StatusCode.ALERT_ERROR;
				response.StatusDescription = ex.Message;
			}
			return response;
		}
	}
}
