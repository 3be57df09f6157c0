/*
 * Tests MonitoredItem, the MonitorRule schedule and MonitorServer. RecordingOperations is used as
 * the OperationSet and records each saved status and each sent alert. Perform runs a check,
 * derives the status from the error count and the content hash, saves the response and sends any
 * alert through the operation set. MonitorServer loads items through GetMonitoredItems and runs
 * them on a work queue, whose state changes and worker exceptions the tests watch.
 * RecordingOperations can also slow saves, count overlapping saves, and make saves or loads throw
 * to drive the failure paths.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using BlackHen.Threading;
using Xunit;
using ZALTETIX.Common;

namespace ZALTETIXCommonTests
{
    class RecordingOperations : OperationSet
    {
        public readonly List<StatusCode> Saved = new List<StatusCode>();
        public readonly List<StatusCode> Alerts = new List<StatusCode>();
        public List<MonitoredItem> Items = new List<MonitoredItem>();
        /// <summary>
        /// SaveDelay holds each save open for that many milliseconds. Running and MaxRunning count
        /// overlapping saves, and FailLoads is how many loads throw before loading works.
        /// </summary>
        public int SaveDelay, Running, MaxRunning, FailLoads;
        public bool Fail;

        public int SaveResponse(MonitoredItem itm)
        {
            if (Fail) throw new InvalidOperationException("database down");
            // Saves can run on several worker threads at once, so the counters and lists change
            // only under the lock.
            lock (this) MaxRunning = Math.Max(MaxRunning, ++Running);
            Thread.Sleep(SaveDelay);
            lock (this) { Running--; Saved.Add(itm.Response.StatusCode); }
            return 1;
        }

        public string SendAlert(MonitoredItem itm)
        {
            lock (this) Alerts.Add(itm.Response.StatusCode);
            return "sent";
        }

        public List<MonitoredItem> GetMonitoredItems()
        {
            // The decrement happens after the comparison, so with FailLoads = 1 the first call
            // throws and the second returns the items.
            if (FailLoads-- > 0) throw new InvalidOperationException("database down");
            List<MonitoredItem> items = Items;
            // Each batch is handed out once, and later calls get an empty list until new items are
            // added.
            Items = new List<MonitoredItem>();
            return items;
        }

        public MonitoredItem Item(MonitorProtocol protocol, string url, int port, bool checkContent, bool alertOnChange, int sendAfter)
        {
            // Every item gets rule id 10, a window from 00:00 to 23:59:59 and all weekdays.
            // sendAfter is the consecutive error count at which an alert goes out.
            return new MonitoredItem(this, 1, protocol, url, port, "", "", true, "", checkContent, alertOnChange, 0,
                10, TimeSpan.Zero, new TimeSpan(23, 59, 59), 0, MonitorRule.AllDays(), 5, sendAfter);
        }
    }

    public class MonitoredItemTests
    {
        [Fact]
        public void ErrorsAlertOnceAtSendAfterThenRestore()
        {
            var ops = new RecordingOperations();
            MonitoredItem item = ops.Item(MonitorProtocol.CUSTOM, "127.0.0.1", ScriptServer.ClosedPort(), false, true, 2);
            // First failure against the closed port: ALERT_ERROR, with no alert sent yet.
            item.Perform();
            Assert.Equal(StatusCode.ALERT_ERROR, item.Response.StatusCode);
            // The second failure reaches sendAfter = 2, so the alert is sent and its result "sent"
            // lands in AlertError.
            item.Perform();
            Assert.Equal(StatusCode.SEND_ALERT_ERROR, item.Response.StatusCode);
            Assert.Equal("sent", item.Response.AlertError);
            // The third failure is counted (ErrorCount 3) but saves plain ALERT_ERROR without a
            // second alert.
            item.Perform();
            Assert.Equal(3, item.Request.ErrorCount);
            using (var open = new ScriptServer("hi", (l, s) => false))
            {
                item.Request.Port = open.Port;
                // The first success after errors gives SERVICE_RESTORED, sends an alert and resets
                // ErrorCount. The next success is plain OK.
                item.Perform();
                Assert.Equal(StatusCode.SERVICE_RESTORED, item.Response.StatusCode);
                Assert.Equal(0, item.Request.ErrorCount);
                item.Perform();
            }
            Assert.Equal(new List<StatusCode> { StatusCode.ALERT_ERROR, StatusCode.SEND_ALERT_ERROR, StatusCode.ALERT_ERROR,
                StatusCode.SERVICE_RESTORED, StatusCode.OK }, ops.Saved);
            Assert.Equal(new List<StatusCode> { StatusCode.SEND_ALERT_ERROR, StatusCode.SERVICE_RESTORED }, ops.Alerts);
            Assert.Equal(10, item.Response.RuleID);
            // The next check time follows the response time: no more than a second before it and
            // at most five minutes after it.
            Assert.True(item.Rule.dtNextCheck > item.Response.Created.AddSeconds(-1));
            Assert.True(item.Rule.dtNextCheck <= item.Response.Created.AddMinutes(5));
        }

        [Fact]
        public void ContentChangesAlertOrNot()
        {
            string body = "one";
            using (var web = new WebServer(ctx => WebServer.Reply(ctx, 200, body)))
            {
                var ops = new RecordingOperations();
                // With alertOnChange true the item alerts when the body differs and keeps the
                // first hash. With false it alerts when the body stays the same, and the stored
                // hash follows the latest body.
                MonitoredItem onChange = ops.Item(MonitorProtocol.HTTP, web.Url, 80, true, true, 1);
                MonitoredItem onSame = ops.Item(MonitorProtocol.HTTP, web.Url, 80, true, false, 1);
                onChange.Perform();
                onSame.Perform();
                Assert.Equal(StatusCode.OK, onChange.Response.StatusCode);
                Assert.Equal(StatusCode.OK, onSame.Response.StatusCode);
                string firstHash = onChange.Request.HashCode;
                Assert.Equal(onChange.Response.HashCode, firstHash);

                // The same body again alerts the item that has alertOnChange false, and IsChanged
                // stays false.
                onSame.Perform();
                Assert.Equal(StatusCode.SEND_ALERT_CHANGE, onSame.Response.StatusCode);
                Assert.False(onSame.Response.IsChanged);

                body = "two";
                onChange.Perform();
                onSame.Perform();
                // The new body sets IsChanged, but the request keeps the first hash, so later
                // checks still compare against the original content.
                Assert.Equal(StatusCode.SEND_ALERT_CHANGE, onChange.Response.StatusCode);
                Assert.True(onChange.Response.IsChanged);
                Assert.Equal(firstHash, onChange.Request.HashCode);
                Assert.Equal(StatusCode.OK, onSame.Response.StatusCode);
                Assert.Equal(onSame.Response.HashCode, onSame.Request.HashCode);
            }
        }
    }

    public class MonitorRuleScheduleTests
    {
        static MonitorRule Rule(int weekDays)
        {
            // The window runs from 08:00 to 18:00, with a check every 15 minutes.
            return new MonitorRule { StartTime = new TimeSpan(8, 0, 0), EndTime = new TimeSpan(18, 0, 0), CheckPeriod = 15, WeekDays = weekDays };
        }

        /// <summary>
        /// This date is a Monday, and the day offsets below count from it.
        /// </summary>
        static readonly DateTime Monday = new DateTime(2024, 3, 4);

        [Fact]
        public void NextTimeInsideAndOutsideTheWindow()
        {
            MonitorRule all = Rule(MonitorRule.AllDays());
            // Inside the window a time moves to the next 15-minute slot after the start: 08:37
            // gives 08:45. A time already on a slot moves on, so 08:45 gives 09:00.
            Assert.Equal(Monday.AddHours(8).AddMinutes(45), all.getNextRequestTime(Monday.AddHours(8).AddMinutes(37)));
            Assert.Equal(Monday.AddHours(9), all.getNextRequestTime(Monday.AddHours(8).AddMinutes(45)));
            // Before the window the start is returned (07:00 gives 08:00); after it, the next
            // day's start (19:00 gives Tuesday 08:00).
            Assert.Equal(Monday.AddHours(8), all.getNextRequestTime(Monday.AddHours(7)));
            Assert.Equal(Monday.AddDays(1).AddHours(8), all.getNextRequestTime(Monday.AddHours(19)));
        }

        [Fact]
        public void WeekdayMaskPicksTheNextActiveDay()
        {
            // Monday only, asked at Monday 19:00, gives the next Monday seven days on. Saturday
            // only, asked Monday 10:00, gives 08:00 five days later.
            Assert.Equal(Monday.AddDays(7).AddHours(8), Rule((int)WeekDays.Monday).getNextRequestTime(Monday.AddHours(19)));
            Assert.Equal(Monday.AddDays(5).AddHours(8), Rule((int)WeekDays.Saturday).getNextRequestTime(Monday.AddHours(10)));
            Assert.Equal(Monday.AddDays(6).AddHours(8), Rule((int)WeekDays.Sunday).getNextRequestTime(Monday.AddHours(7)));
            // A mask of 0 has no active day and gives DateTime.MaxValue.
            Assert.Equal(DateTime.MaxValue, Rule(0).getNextRequestTime(Monday.AddHours(10)));
        }
    }

    public class MonitorServerTests
    {
        [Fact]
        public void LoadsItemsAndRunsThemWithinTheLimit()
        {
            using (var open = new ScriptServer("hi", (l, s) => false))
            {
                // Each save lasts 300 ms, so saves overlap long enough for MaxRunning to show the
                // concurrency limit.
                var ops = new RecordingOperations { SaveDelay = 300 };
                var items = Enumerable.Range(0, 4).Select(i => ops.Item(MonitorProtocol.CUSTOM, "127.0.0.1", open.Port, false, true, 1)).ToList();
                ops.Items.AddRange(items);
                var server = new MonitorServer(ops, 50, 4, 2);
                var seen = new List<WorkItemState>();
                // The event fires from worker threads, so the list is locked. Each of the four
                // items must pass through Queued, Running and Completed exactly once.
                server.Queue.ChangedWorkItemState += (s, e) => { lock (seen) seen.Add(e.WorkItem.State); };
                server.Start();
                var watch = Stopwatch.StartNew();
                // Polls every 20 ms until all items complete, with a 10-second cap.
                while (items.Any(i => i.State != WorkItemState.Completed) && watch.ElapsedMilliseconds < 10000)
                    Thread.Sleep(20);
                server.Stop();
                Assert.All(items, i => Assert.Equal(WorkItemState.Completed, i.State));
                Assert.Equal(Enumerable.Repeat(StatusCode.OK, 4), ops.Saved);
                // Four items were ready, but at most two saves ran at the same time.
                Assert.Equal(2, ops.MaxRunning);
                lock (seen)
                    foreach (WorkItemState st in new[] { WorkItemState.Queued, WorkItemState.Running, WorkItemState.Completed })
                        Assert.Equal(4, seen.Count(x => x == st));
            }
        }

        [Fact]
        public void AFailingItemIsReported()
        {
            // Every save throws, so Perform fails inside the worker.
            var ops = new RecordingOperations { Fail = true };
            MonitoredItem item = ops.Item(MonitorProtocol.CUSTOM, "127.0.0.1", ScriptServer.ClosedPort(), false, true, 1);
            ops.Items.Add(item);
            var server = new MonitorServer(ops, 50, 1, 1);
            var failed = new ManualResetEventSlim();
            Exception error = null;
            WorkItem failedItem = null;
            // The exception reaches WorkerException together with the failing item, and the item
            // is left in the Failing state.
            server.Queue.WorkerException += (s, e) => { error = e.Exception; failedItem = e.WorkItem; failed.Set(); };
            server.Start();
            Assert.True(failed.Wait(10000));
            server.Stop();
            Assert.Same(item, failedItem);
            Assert.Equal(WorkItemState.Failing, item.State);
            Assert.Equal("database down", error.Message);
        }

        [Fact]
        public void AFailedLoadIsTriedAgain()
        {
            // The first load throws, so the item can complete only if the server loads again after
            // that failure.
            var ops = new RecordingOperations { FailLoads = 1 };
            using (var open = new ScriptServer("hi", (l, s) => false))
            {
                MonitoredItem item = ops.Item(MonitorProtocol.CUSTOM, "127.0.0.1", open.Port, false, true, 1);
                ops.Items.Add(item);
                var server = new MonitorServer(ops, 50, 1, 1);
                server.Start();
                var watch = Stopwatch.StartNew();
                while (item.State != WorkItemState.Completed && watch.ElapsedMilliseconds < 10000)
                    Thread.Sleep(20);
                server.Stop();
                Assert.Equal(WorkItemState.Completed, item.State);
            }
        }
    }
}
