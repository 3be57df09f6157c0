/*
 * Tests saving, loading, updating and deleting MonitorRequest and MonitorRule through one open
 * connection to a new database made by MonitorService.CreateDatabase for each test. Each type has
 * two sets of methods: server saves assign the ID themselves, while monitor saves keep the ID the
 * caller set. A second save of the same object updates the row instead of inserting a new one.
 * Monitor writes that fail return false and add a line to LogFile.
 */
extern alias zc;
using System;
using System.IO;
using Xunit;
using ZALTETIX.Common;
using SqlConnection = zc::System.Data.SqlClient.SqlConnection;

namespace ZALTETIXCommonTests
{
    // MonitorRequest / MonitorRule persistence on an SQLite database made from schema.sql.
    public class PersistenceTests : IDisposable
    {
        readonly string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".db");
        readonly SqlConnection db;

        public PersistenceTests()
        {
            MonitorService.CreateDatabase(path);
            db = new SqlConnection("Data Source=" + path);
            db.Open();
        }

        public void Dispose() { db.Close(); File.Delete(path); }

        [Fact]
        public void RequestServerDbSaveLoadUpdateDelete()
        {
            var request = new MonitorRequest { Name = "n", URL = "http://127.0.0.1/", UsePassive = false, CheckContent = true, Closed = DateTime.MaxValue, Hoster = "h" };
            // The first save inserts a row and sets ID to a positive value.
            Assert.True(request.SaveServerDB(db));
            int id = request.ID;
            Assert.True(id > 0);
            request.URL = "http://127.0.0.1/b";
            // Saving again with ID set updates the same row, and ID is unchanged.
            Assert.True(request.SaveServerDB(db));
            Assert.Equal(id, request.ID);

            var loaded = new MonitorRequest();
            Assert.True(loaded.LoadFromServerDB(id, db));
            Assert.Equal("http://127.0.0.1/b", loaded.URL);
            Assert.False(loaded.UsePassive);
            Assert.True(loaded.CheckContent);
            // DateTime.MaxValue and both flag values come back exactly as saved.
            Assert.Equal(DateTime.MaxValue, loaded.Closed);
            Assert.Equal("h", loaded.Hoster);

            Assert.True(loaded.DeleteFromDB(id, db));
            Assert.False(loaded.ExistInDB(id, db));
            // Once the row is gone, delete and load both report false instead of throwing.
            Assert.False(loaded.DeleteFromDB(id, db));
            Assert.False(loaded.LoadFromServerDB(id, db));
        }

        [Fact]
        public void RequestMonitorDbKeepsIdAndUpdatesErrorCount()
        {
            var request = new MonitorRequest { ID = 500, URL = "ftp://127.0.0.1/" };
            // ID 500 is kept as given, and the second save updates that row's ErrorCount.
            Assert.True(request.SaveMonitorDB(db));
            request.ErrorCount = 3;
            Assert.True(request.SaveMonitorDB(db));
            var loaded = new MonitorRequest();
            Assert.True(loaded.LoadFromMonitorDB(500, db));
            Assert.Equal(3, loaded.ErrorCount);
            Assert.Equal("ftp://127.0.0.1/", loaded.URL);
        }

        [Fact]
        public void RuleServerAndMonitorDb()
        {
            var rule = new MonitorRule { RequestID = 1, StartTime = TimeSpan.FromHours(8), EndTime = TimeSpan.FromHours(17), WeekDays = 31, CheckPeriod = 10, Email = "a@127.0.0.1", IsActive = true };
            Assert.True(rule.SaveServerDB(db));
            var loaded = new MonitorRule();
            Assert.True(loaded.LoadFromServerDB(rule.ID, db));
            Assert.Equal(TimeSpan.FromHours(17), loaded.EndTime);
            Assert.Equal("a@127.0.0.1", loaded.Email);
            Assert.True(loaded.IsActive);

            var kept = new MonitorRule { ID = 900, RequestID = 1, GMT = 2 };
            // The same applies to rules: ID 900 is kept, and the second save overwrites GMT.
            Assert.True(kept.SaveMonitorDB(db));
            kept.GMT = 5;
            Assert.True(kept.SaveMonitorDB(db));
            Assert.True(loaded.LoadFromMonitorDB(900, db));
            Assert.Equal(5, loaded.GMT);
            Assert.True(loaded.DeleteFromDB(900, db));
            Assert.False(loaded.ExistInDB(900, db));
        }

        [Fact]
        public void MonitorDbFailureIsLogged()
        {
            // The connection points at a new path and is never opened, so writes through it fail.
            var closed = new SqlConnection("Data Source=" + Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".db"));
            Assert.False(new MonitorRule { ID = 1 }.UpdateMonitorDB(closed));
            Assert.False(new MonitorRequest { ID = 1 }.InsertMonitorDB(closed));
            // Each failure writes the operation name, "UpdateRule : " or "InsertRequest : ", to
            // the current month's log.
            string log = File.ReadAllText(LogFile.FileName());
            Assert.Contains("UpdateRule : ", log);
            Assert.Contains("InsertRequest : ", log);
        }
    }
}
