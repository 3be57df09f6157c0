/*
 * Tests the tab-separated text form of MonitorRequest, MonitorRule and MonitorResponse, the
 * ZALTETIXCommand format built on it, and LogFile. Each record's ToString must parse back through
 * Parse to identical text, and Parse returns false when the field count is wrong. A command is a
 * three-letter name, a tab and the record text; parsing splits off the name and leaves the rest in
 * Data.
 */
using System;
using System.IO;
using System.Text;
using Xunit;
using ZALTETIX.Common;

namespace ZALTETIXCommonTests
{
    public class TextFormatTests
    {
        static MonitorRequest Request()
        {
            return new MonitorRequest
            {
                ID = 12, Modified = new DateTime(2024, 3, 4, 10, 11, 12), Closed = new DateTime(2030, 1, 2, 3, 4, 5),
                Protocol = MonitorProtocol.FTP, URL = "ftp://127.0.0.1/", Port = 21, UserName = "joe", Password = "pw",
                UsePassive = false, HashCode = "abc", CheckContent = true, AlertOnChange = false, IsActive = true
            };
        }

        [Fact]
        public void RequestRoundTripAndWrongFieldCount()
        {
            MonitorRequest a = Request(), b = new MonitorRequest();
            Assert.True(b.Parse(a.ToString()));
            Assert.Equal(a.ToString(), b.ToString());
            Assert.Equal(a.Modified, b.Modified);
            Assert.Equal(a.Closed, b.Closed);
            Assert.Equal(MonitorProtocol.FTP, b.Protocol);
            Assert.False(b.UsePassive);
            Assert.True(b.CheckContent && b.IsActive && !b.AlertOnChange);

            // One extra field fails the parse, and URL becomes "" instead of keeping the value
            // from the earlier parse, so a failed Parse resets the fields.
            Assert.False(b.Parse(a.ToString() + "\textra"));
            Assert.Equal("", b.URL);
            Assert.False(b.Parse("1\t2"));
        }

        [Fact]
        public void RuleRoundTripAndWrongFieldCount()
        {
            var a = new MonitorRule
            {
                ID = 3, RequestID = 12, StartTime = new TimeSpan(8, 30, 0), EndTime = new TimeSpan(17, 45, 10),
                GMT = -2, WeekDays = 62, CheckPeriod = 15, SendAfter = 3, IsActive = true
            };
            var b = new MonitorRule();
            Assert.True(b.Parse(a.ToString()));
            Assert.Equal(a.ToString(), b.ToString());
            Assert.Equal(new TimeSpan(17, 45, 10), b.EndTime);
            Assert.Equal(-2, b.GMT);
            Assert.True(b.IsActive);

            // Replacing the final character with "-1" makes the rule inactive, so the last field
            // only counts as true for the value ToString writes.
            Assert.True(b.Parse(a.ToString().Substring(0, a.ToString().Length - 1) + "-1"));
            Assert.False(b.IsActive);
            // A three-field line is refused and ID drops back to 0.
            Assert.False(b.Parse("3\t12\t08:30"));
            Assert.Equal(0, b.ID);
        }

        [Fact]
        public void ResponseRoundTripShiftsCreatedByGmt()
        {
            var a = new MonitorResponse
            {
                MonitorID = 1, RequestID = 12, RuleID = 3, Created = new DateTime(2024, 3, 4, 10, 0, 0), ReplyTime = 20,
                LoadTime = 30, ContentSize = 40, HashCode = "h", IsChanged = true, StatusCode = StatusCode.SEND_ALERT_CHANGE,
                StatusDescription = "changed", AlertError = "", GMT = 3
            };
            var b = new MonitorResponse();
            Assert.True(b.Parse(a.ToString()));
            // Created does not round-trip unchanged: the local time is converted to UTC and then
            // shifted by GMT. For example, 10:00 local in a UTC+1 zone comes back as 09:00 + 3 h =
            // 12:00.
            Assert.Equal(TimeZone.CurrentTimeZone.ToUniversalTime(a.Created).AddHours(3), b.Created);
            Assert.Equal(StatusCode.SEND_ALERT_CHANGE, b.StatusCode);
            Assert.True(b.IsChanged);
            Assert.Equal(new object[] { 1, 12, 3, 20, 30, 40, "h", "changed", "" },
                new object[] { b.MonitorID, b.RequestID, b.RuleID, b.ReplyTime, b.LoadTime, b.ContentSize, b.HashCode, b.StatusDescription, b.AlertError });

            Assert.False(b.Parse("1\t2\t3"));
            // After a failed parse the status is ERROR.
            Assert.Equal(StatusCode.ERROR, b.StatusCode);
        }

        [Fact]
        public void CommandsAreBuiltAndParsed()
        {
            MonitorRequest req = Request();
            string raw = ZALTETIXCommand.InsertRequest(req);
            Assert.Equal("INS\t" + req.ToString(), raw);
            var cmd = new ZALTETIXCommand(Encoding.ASCII.GetBytes(raw));
            Assert.Equal(ZALTETIXCommandType.INS, cmd.Command);
            var back = new MonitorRequest();
            Assert.True(back.Parse(cmd.Data));
            Assert.Equal(req.URL, back.URL);

            var rule = new MonitorRule { ID = 5 };
            Assert.Equal("UPR\t" + rule.ToString(), ZALTETIXCommand.UpdateRule(rule));
            Assert.Equal("DER\t7", ZALTETIXCommand.DeleteRule(7));
            // The GMT offset and the comma-separated id list are separate tab fields.
            Assert.Equal("URG\t-3\t1,2", ZALTETIXCommand.UpdateRulesGMT(-3, "1,2"));

            cmd = new ZALTETIXCommand(Encoding.ASCII.GetBytes(ZALTETIXCommand.DeleteRequest(9)));
            Assert.Equal(ZALTETIXCommandType.DEL, cmd.Command);
            Assert.Equal("9", cmd.Data);
            Assert.Equal("DEL\t9", Encoding.ASCII.GetString(cmd.ToArray()));

            // Command names are matched without regard to case, and a line without a tab leaves
            // Data empty.
            cmd.Parse(Encoding.ASCII.GetBytes("bye"));
            Assert.Equal(ZALTETIXCommandType.BYE, cmd.Command);
            Assert.Equal("", cmd.Data);
            // An unknown name falls back to VER, but the text after the tab is still kept as Data.
            cmd.Parse(Encoding.ASCII.GetBytes("XYZ\tpayload"));
            Assert.Equal(ZALTETIXCommandType.VER, cmd.Command);
            Assert.Equal("payload", cmd.Data);
        }

        [Fact]
        public void LogFileAppendsLines()
        {
            string path = Path.GetFullPath(LogFile.FileName());
            // The name is six digits of year and month plus ".log", so each calendar month gets
            // its own file.
            Assert.Equal(DateTime.Now.ToString("yyyyMM") + ".log", Path.GetFileName(path));
            string marker = Guid.NewGuid().ToString();
            LogFile.Write(marker + " one");
            LogFile.Write(marker + " two");
            // Other tests write to the same file, so lines are found by the unique marker and
            // checked by relative order, not by position.
            var lines = new System.Collections.Generic.List<string>(File.ReadAllLines(path));
            Assert.True(lines.IndexOf(marker + " one") >= 0);
            Assert.True(lines.IndexOf(marker + " two") > lines.IndexOf(marker + " one"));
        }
    }
}
