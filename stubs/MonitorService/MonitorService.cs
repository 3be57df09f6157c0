// Stand-in for the ZALTETIX monitor service, the outside TCP service that MonitorCommander talks to.
// Listens on 127.0.0.1 (port from the command line, default 8910), sends a greeting, reads the
// ZALTETIXCommand raw commands (INS, UPD, DEL, INR, UPR, DER, URG), stores requests and rules in its
// monitor database (an SQLite file from the command line, made from the library's schema.sql when
// missing or empty) with the library's own monitor-DB calls, answers "+OK" or "-ERR ...", and closes
// on BYE.
extern alias zc;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using BRAREREL.Tools;
using ZALTETIX.Common;
using SqlCommand = zc::System.Data.SqlClient.SqlCommand;
using SqlConnection = zc::System.Data.SqlClient.SqlConnection;
using SqlParameter = zc::System.Data.SqlClient.SqlParameter;
using SqlDataReader = zc::System.Data.SqlClient.SqlDataReader;

public static class MonitorService
{
	public static void Main(string[] args)
	{
		int port = args.Length > 0 ? int.Parse(args[0]) : 8910;
		string db = args.Length > 1 ? args[1] : "monitor.db";
		Start(port, db);
		Console.WriteLine("Monitor service on 127.0.0.1:" + port + ", database " + Path.GetFullPath(db));
		Thread.Sleep(Timeout.Infinite);
	}

	// Starts listening (port 0 takes a free one) and serves each client on its own thread.
	public static TcpListener Start(int port, string db)
	{
		CreateDatabase(db);
		TcpListener listener = new TcpListener(IPAddress.Loopback, port);
		listener.Start();
		new Thread(() => {
			try { while (true) { TcpClient client = listener.AcceptTcpClient(); new Thread(() => Serve(client, db)) { IsBackground = true }.Start(); } }
			catch (SocketException) { } // listener stopped
		}) { IsBackground = true }.Start();
		return listener;
	}

	public static void CreateDatabase(string db)
	{
		if (File.Exists(db) && new FileInfo(db).Length > 0) return;
		using (StreamReader schema = new StreamReader(typeof(MonitorService).Assembly.GetManifestResourceStream("schema.sql")))
		using (SqlConnection c = new SqlConnection("Data Source=" + db)) {
			c.Open();
			new SqlCommand(schema.ReadToEnd(), c).ExecuteNonQuery();
		}
	}

	static void Serve(TcpClient client, string db)
	{
		using (client)
		using (SqlConnection c = new SqlConnection("Data Source=" + db)) {
			c.Open();
			NetworkStream stream = client.GetStream();
			Send(stream, "+OK ZALTETIX monitor service ready");
			byte[] buffer = new byte[4096];
			while (true) {
				MemoryStream ms = new MemoryStream();
				do {
					int n = stream.Read(buffer, 0, buffer.Length);
					if (n <= 0) return;
					ms.Write(buffer, 0, n);
				} while (stream.DataAvailable);
				string reply;
				try {
					ZALTETIXCommand command = new ZALTETIXCommand(ms.ToArray());
					if (command.Command == ZALTETIXCommandType.BYE) return;
					reply = Handle(command, c);
				} catch (Exception ex) {
					reply = "-ERR " + ex.Message;
				}
				Console.WriteLine(Encoding.ASCII.GetString(ms.ToArray()).Split('\t')[0] + " -> " + reply);
				Send(stream, reply);
			}
		}
	}

	static void Send(NetworkStream stream, string text)
	{
		byte[] data = Encoding.ASCII.GetBytes(text + "\r\n");
		stream.Write(data, 0, data.Length);
	}

	static string Handle(ZALTETIXCommand command, SqlConnection c)
	{
		MonitorRequest request = new MonitorRequest();
		MonitorRule rule = new MonitorRule();
		switch (command.Command) {
			case ZALTETIXCommandType.INS:
			case ZALTETIXCommandType.UPD:
				return Answer(request.Parse(command.Data) && request.SaveMonitorDB(c), "request not stored");
			case ZALTETIXCommandType.DEL:
				return Answer(request.DeleteFromDB(Converters.ToInt(command.Data), c), "no such request");
			case ZALTETIXCommandType.INR:
			case ZALTETIXCommandType.UPR:
				return Answer(rule.Parse(command.Data) && rule.SaveMonitorDB(c), "rule not stored");
			case ZALTETIXCommandType.DER:
				return Answer(rule.DeleteFromDB(Converters.ToInt(command.Data), c), "no such rule");
			case ZALTETIXCommandType.URG:
				// Data: new GMT, a tab, then the request IDs separated by commas.
				string[] parts = command.Data.Split('\t');
				if (parts.Length != 2) return "-ERR bad URG data";
				bool ok = true;
				foreach (string id in parts[1].Split(new char[] { ',', ' ' }, StringSplitOptions.RemoveEmptyEntries))
					foreach (int ruleId in RuleIds(Converters.ToInt(id), c)) {
						ok &= rule.LoadFromMonitorDB(ruleId, c);
						rule.GMT = Converters.ToInt(parts[0]);
						ok &= rule.UpdateMonitorDB(c);
					}
				return Answer(ok, "rules not updated");
			default:
				return "-ERR unknown command";
		}
	}

	static string Answer(bool ok, string error) { return ok ? "+OK" : "-ERR " + error; }

	static List<int> RuleIds(int requestId, SqlConnection c)
	{
		SqlCommand command = new SqlCommand("SELECT ID FROM MonitorRules WHERE RequestID = @RequestID", c);
		command.Parameters.Add(new SqlParameter("@RequestID", requestId));
		List<int> ids = new List<int>();
		SqlDataReader reader = command.ExecuteReader();
		while (reader.Read()) ids.Add(Converters.ToInt(reader[0]));
		reader.Close();
		return ids;
	}
}
