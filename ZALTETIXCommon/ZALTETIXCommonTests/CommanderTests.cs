/*
 * Tests for MonitorCommander, which sends ZALTETIXCommand text to a MonitorService started on port
 * 0 with its own temporary database file. The constructor connects for each test instance. Dispose
 * disconnects, stops the service and deletes the file, so no data carries between tests. The
 * asserts open that same file directly and read records back through each type's
 * LoadFromMonitorDB.
 */
extern alias zc;
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Xunit;
using ZALTETIX.Common;
using SqlConnection = zc::System.Data.SqlClient.SqlConnection;

namespace ZALTETIXCommonTests
{
    // MonitorCommander against the monitor service stand-in, run in-process on a free loopback port.
    public class CommanderTests : IDisposable
    {
        readonly string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".db");
        readonly TcpListener service;
        readonly MonitorCommander commander = new MonitorCommander();

        public CommanderTests()
        {
            // The real port is read back from LocalEndpoint because port 0 only asks for any free
            // one.
            service = MonitorService.Start(0, path);
            Assert.True(commander.Connect("127.0.0.1", ((IPEndPoint)service.LocalEndpoint).Port));
        }

        public void Dispose() { commander.Disconnect(); service.Stop(); File.Delete(path); }

        /// <summary>
        /// Returns the item when load reports success and default(T) otherwise, which is how the
        /// deleted request shows up as null.
        /// </summary>
        T Stored<T>(Func<T, SqlConnection, bool> load, T item)
        {
            using (var db = new SqlConnection("Data Source=" + path)) { db.Open(); return load(item, db) ? item : default(T); }
        }

        [Fact]
        public void RequestsAndRulesAreStoredUpdatedAndDeleted()
        {
            var request = new MonitorRequest { ID = 7, URL = "http://127.0.0.1/", Port = 80, IsActive = true };
            var rule = new MonitorRule { ID = 70, RequestID = 7, StartTime = TimeSpan.FromHours(6), EndTime = TimeSpan.FromHours(20), CheckPeriod = 15, IsActive = true };
            Assert.True(commander.SendData(ZALTETIXCommand.InsertRequest(request)));
            Assert.True(commander.SendData(ZALTETIXCommand.InsertRule(rule)));
            Assert.Equal("http://127.0.0.1/", Stored((r, db) => r.LoadFromMonitorDB(7, db), new MonitorRequest()).URL);
            Assert.Equal(15, Stored((r, db) => r.LoadFromMonitorDB(70, db), new MonitorRule()).CheckPeriod);

            request.URL = "http://127.0.0.1/x";
            Assert.True(commander.SendData(ZALTETIXCommand.UpdateRequest(request)));
            Assert.Equal("http://127.0.0.1/x", Stored((r, db) => r.LoadFromMonitorDB(7, db), new MonitorRequest()).URL);
            // The id list "7" names the request, not the rule's own id 70, yet rule 70 receives
            // GMT 3.
            Assert.True(commander.SendData(ZALTETIXCommand.UpdateRulesGMT(3, "7")));
            Assert.Equal(3, Stored((r, db) => r.LoadFromMonitorDB(70, db), new MonitorRule()).GMT);

            Assert.True(commander.SendData(ZALTETIXCommand.DeleteRule(70)));
            Assert.True(commander.SendData(ZALTETIXCommand.DeleteRequest(7)));
            // A second delete of the same request gives false, so SendData reports the service's
            // result and not just that the text was sent.
            Assert.False(commander.SendData(ZALTETIXCommand.DeleteRequest(7)));
            Assert.Null(Stored((r, db) => r.LoadFromMonitorDB(7, db), new MonitorRequest()));
        }

        [Fact]
        public void UnknownOrMalformedCommandsAreRefused()
        {
            // An unknown command name and an INS with unparsable data are both refused, and the
            // connection stays open.
            Assert.False(commander.SendData("XYZ\t1"));
            Assert.False(commander.SendData("INS\tnot a request"));
            Assert.True(commander.Connected);
        }

        [Fact]
        public void DisconnectAndRefusedPort()
        {
            commander.Disconnect();
            Assert.False(commander.Connected);
            Assert.False(commander.SendData(ZALTETIXCommand.DeleteRequest(1)));
            // Nothing listens on ClosedPort, so Connect returns false instead of throwing.
            Assert.False(new MonitorCommander().Connect("127.0.0.1", ScriptServer.ClosedPort()));
        }
    }
}
