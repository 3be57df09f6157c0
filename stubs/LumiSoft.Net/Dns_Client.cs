// Stand-in for LumiSoft.Net.Dns.Client (Dns_Client, DnsServerResponse, QTYPE): hands on to DnsClient.NET,
// asking the first server of DnsServers on port 53.
using System;
using System.Net;
using DnsClient;

namespace LumiSoft.Net.Dns.Client
{
    public enum QTYPE { A = 1 }

    /// <summary>
    /// Holds only ConnectionOk here. LumiSoft's response also carries the response code and answer
    /// records.
    /// </summary>
    public class DnsServerResponse
    {
        internal DnsServerResponse(bool connectionOk) { ConnectionOk = connectionOk; }
        public bool ConnectionOk { get; private set; }
    }

    public class Dns_Client
    {
        public static string[] DnsServers = new string[0];
        public static bool UseDnsCache = true;

        public DnsServerResponse Query(string queryText, QTYPE queryType)
        {
            var options = new LookupClientOptions(new NameServer(IPAddress.Parse(DnsServers[0]), 53))
            {
                UseCache = UseDnsCache, Timeout = TimeSpan.FromSeconds(2), Retries = 1, UseTcpFallback = false
            };
            try
            {
                new LookupClient(options).Query(queryText, (QueryType)queryType);
                return new DnsServerResponse(true);
            }
            catch (DnsResponseException)
            {
                return new DnsServerResponse(false);
            }
        }
    }
}
