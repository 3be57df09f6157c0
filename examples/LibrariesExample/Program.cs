// Calls the libraries' parts that WatchDog itself does not call: MonitorCommander against the monitor
// service, MonitorRequest / MonitorRule persistence, Security (Blowfish), Archivers (GZip), HTTPClient.
// Usage: LibrariesExample.exe PORT MONITOR_DB SERVER_DB   (the monitor service runs on 127.0.0.1:PORT
// with MONITOR_DB; both databases are made from schema.sql when missing or empty).
extern alias zc;
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using BRAREREL.Tools;
using ZALTETIX.Common;
using SqlConnection = zc::System.Data.SqlClient.SqlConnection;

static class Program
{
	static int Main(string[] args)
	{
		// Exits with 1 unless exactly three arguments are given.
		if (args.Length != 3) { Console.WriteLine("usage: LibrariesExample.exe PORT MONITOR_DB SERVER_DB"); return 1; }

		// MonitorCommander against the monitor service.
		MonitorCommander commander = new MonitorCommander();
		// args[0] is parsed as the service port; int.Parse throws on a value that is not a number.
		Console.WriteLine("Connect: " + commander.Connect("127.0.0.1", int.Parse(args[0])));
		MonitorRequest request = new MonitorRequest { ID = 1001, URL = "http://127.0.0.1/", Port = 80, Modified = DateTime.Now, IsActive = true };
		// RequestID 1001 ties the rule to the request above, and the two IDs are read back later
		// from the monitor database.
		MonitorRule rule = new MonitorRule { ID = 2001, RequestID = 1001, StartTime = TimeSpan.FromHours(8), EndTime = TimeSpan.FromHours(18), WeekDays = MonitorRule.AllDays(), CheckPeriod = 5, SendAfter = 2, IsActive = true };
		Console.WriteLine("INS request: " + commander.SendData(ZALTETIXCommand.InsertRequest(request)));
		Console.WriteLine("INR rule: " + commander.SendData(ZALTETIXCommand.InsertRule(rule)));
		// "XYZ" is not one of the commands built by ZALTETIXCommand, so this line prints what
		// SendData gives for an unknown command.
		Console.WriteLine("Unknown command XYZ: " + commander.SendData("XYZ\t1"));
		commander.Disconnect();
		// Loading 1001 and 2001 from the same file the service uses shows what the service stored
		// from the two commands above.
		MonitorService.CreateDatabase(args[1]);
		using (SqlConnection monitorDb = new SqlConnection("Data Source=" + args[1])) {
			monitorDb.Open();
			MonitorRequest storedRequest = new MonitorRequest();
			MonitorRule storedRule = new MonitorRule();
			Console.WriteLine("Request stored by the service: " + storedRequest.LoadFromMonitorDB(1001, monitorDb) + " " + storedRequest.URL);
			Console.WriteLine("Rule stored by the service: " + storedRule.LoadFromMonitorDB(2001, monitorDb) + " " + storedRule.StartTime + "-" + storedRule.EndTime + " every " + storedRule.CheckPeriod + " min");
		}

		// Server DB persistence: save (insert), load, save again (update), delete.
		MonitorService.CreateDatabase(args[2]);
		using (SqlConnection serverDb = new SqlConnection("Data Source=" + args[2])) {
			serverDb.Open();
			// ID is left unset before the first save, and the next line prints saved.ID after
			// SaveServerDB.
			MonitorRequest saved = new MonitorRequest { Name = "example", URL = "http://127.0.0.1/a", Modified = DateTime.Now };
			Console.WriteLine("SaveServerDB (insert): " + saved.SaveServerDB(serverDb) + ", ID " + saved.ID);
			MonitorRequest loaded = new MonitorRequest();
			Console.WriteLine("LoadFromServerDB: " + loaded.LoadFromServerDB(saved.ID, serverDb) + " " + loaded.Name + " " + loaded.URL);
			loaded.URL = "http://127.0.0.1/b";
			MonitorRequest reloaded = new MonitorRequest();
			// Concatenation is evaluated left to right, so the update runs before the reload that
			// prints the new URL.
			Console.WriteLine("SaveServerDB (update): " + loaded.SaveServerDB(serverDb) + ", reloaded: " + reloaded.LoadFromServerDB(saved.ID, serverDb) + " " + reloaded.URL);
			// In the same way, DeleteFromDB runs before ExistInDB, so the second value shows
			// whether the row is still there after the delete.
			Console.WriteLine("DeleteFromDB: " + loaded.DeleteFromDB(saved.ID, serverDb) + ", still there: " + loaded.ExistInDB(saved.ID, serverDb));
		}

		// Security and Archivers.
		byte[] key = Encoding.ASCII.GetBytes("example key");
		byte[] secret = Security.BlowFishEncode("Blowfish text", key);
		// The decoded bytes are read as UTF-16, and trailing '\0' characters are trimmed before
		// printing.
		Console.WriteLine("Blowfish: " + secret.Length + " bytes -> " + Encoding.Unicode.GetString(Security.BlowFishDecode(secret, key)).TrimEnd('\0'));
		byte[] packed = Archivers.GZip(Encoding.ASCII.GetBytes(new string('a', 1000)));
		// The output shows 1000 repeated 'a' bytes, their packed length, and the length after
		// UnGZip.
		Console.WriteLine("GZip: 1000 bytes -> " + packed.Length + " -> " + Archivers.UnGZip(packed).Length);

		// HTTPClient GET and POST against a loopback HttpListener started here.
		HttpListener http = new HttpListener();
		// Uses the same bind-and-release trick as ScriptServer.ClosedPort, because HttpListener
		// needs an explicit port.
		string url = "http://127.0.0.1:" + FreePort() + "/";
		http.Prefixes.Add(url);
		http.Start();
		// Each response echoes the method, the body and the "sid" cookie the request carried, and
		// sets sid=s1. The second request therefore shows whether HTTPClient sent back the cookie
		// from the first response.
		new Thread(() => {
			while (http.IsListening) {
				HttpListenerContext ctx = http.GetContext();
				string body = new StreamReader(ctx.Request.InputStream).ReadToEnd();
				Cookie sid = ctx.Request.Cookies["sid"];
				ctx.Response.AppendCookie(new Cookie("sid", "s1"));
				byte[] reply = Encoding.ASCII.GetBytes(ctx.Request.HttpMethod + " body=" + body + " sid=" + (sid == null ? "none" : sid.Value));
				ctx.Response.OutputStream.Write(reply, 0, reply.Length);
				ctx.Response.Close();
			}
		}) { IsBackground = true }.Start();
		HTTPClient client = new HTTPClient("sid");
		// The labels assume that empty post data gives a GET and "a=1" gives a POST; the server
		// echoes the method it actually received.
		Console.WriteLine("HTTP GET: " + client.GetHTML(url, "", true));
		Console.WriteLine("HTTP POST: " + client.GetHTML(url, "a=1", true));
		// Returns while the listener thread still runs, and IsBackground lets the process exit
		// anyway.
		return 0;
	}

	static int FreePort()
	{
		System.Net.Sockets.TcpListener l = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
		l.Start();
		int port = ((IPEndPoint)l.LocalEndpoint).Port;
		l.Stop();
		return port;
	}
}
