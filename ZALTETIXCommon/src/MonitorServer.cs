/*
 * Runs a background thread that reloads the monitored items from the OperationSet in a loop, adds
 * each one to a WorkQueue and sleeps between passes. The constructor sets the queue's concurrency
 * and the pool's thread cap. Start must be called before Stop, because monitorThread stays null
 * until Start runs.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using BlackHen.Threading;

namespace ZALTETIX.Common
{
    public class MonitorServer
    {
        Thread monitorThread = null;
        WorkQueue monitorsQueue = null;
        int loadMonitorsDelay = 0;
        OperationSet operations;
        public MonitorServer(OperationSet Operation, int LoadMonitorsDelay, int ThreadsCount, int ConcurrentCount)
        {
            this.operations = Operation;
            this.loadMonitorsDelay = LoadMonitorsDelay;

            this.monitorsQueue = new WorkQueue();
            this.monitorsQueue.ConcurrentLimit = ConcurrentCount;
            ((WorkThreadPool)this.monitorsQueue.WorkerPool).MaxThreads = ThreadsCount;
        }
        public WorkQueue Queue
        {
            get { return this.monitorsQueue; }
        }
        public void Start()
        {
            monitorThread = new Thread(new ThreadStart(Process));
            monitorThread.Start();
        }
        public void Stop()
        {
            // Process never leaves its loop on its own, so aborting the thread is the only way it
            // ends.
            monitorThread.Abort();
        }
        private void Process()
        {
            while (true)
            {
                this.LoadMonitors(null, null);
                // The delay is in milliseconds, so a value of 60000 gives one reload per minute.
                Thread.Sleep(this.loadMonitorsDelay);
            }
        }
        private void LoadMonitors(object sender, EventArgs e)
        {
            // The queue is paused while a batch is added, and the finally block resumes it. This
            // means the queue restarts even when GetMonitoredItems throws.
            this.monitorsQueue.Pause();
            try
            {
                // The lock is taken on the same object that the Queue property exposes, so other
                // code that locks it waits until the whole batch has been added.
                lock (this.monitorsQueue)
                {
                    List<MonitoredItem> items = this.operations.GetMonitoredItems();
                    for (int i = 0; i < items.Count; i++)
                    {
                        this.monitorsQueue.Add(items[i]);
                    }
                }
            }
            catch (Exception ex)
            {
                // A failed load is tried again on the next pass.
                LogFile.Write("LoadMonitors : " + ex.Message);
            }
            finally
            {
                this.monitorsQueue.Resume();
            }
        }
    }
}
