// Stand-in for BlackHen.Threading (WorkQueue, WorkItem, WorkThreadPool, WorkItemState, event args):
// runs each added WorkItem.Perform on worker threads, at most ConcurrentLimit at once, honours
// Pause/Resume and raises ChangedWorkItemState and WorkerException.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Threading;

namespace BlackHen.Threading
{
    public enum WorkItemState { Queued, Running, Completed, Failing }

    public abstract class WorkItem
    {
        public WorkItemState State { get; internal set; }
        public abstract void Perform();
    }

    public class ChangedWorkItemStateEventArgs : EventArgs
    {
        public ChangedWorkItemStateEventArgs(WorkItem item) { WorkItem = item; }
        public WorkItem WorkItem { get; private set; }
    }

    public class ResourceExceptionEventArgs : EventArgs
    {
        public ResourceExceptionEventArgs(WorkItem item, Exception ex) { WorkItem = item; Exception = ex; }
        public WorkItem WorkItem { get; private set; }
        public Exception Exception { get; private set; }
    }

    public class WorkThreadPool
    {
        private readonly BlockingCollection<Action> jobs = new BlockingCollection<Action>();
        private int threads;

        public int MaxThreads { get; set; } = 4;

        internal void Run(Action job)
        {
            jobs.Add(job);
            lock (jobs)
            {
                if (threads >= Math.Max(1, MaxThreads)) return;
                threads++;
            }
            new Thread(() => { foreach (Action a in jobs.GetConsumingEnumerable()) a(); }) { IsBackground = true }.Start();
        }
    }

    public class WorkQueue
    {
        private readonly Queue<WorkItem> pending = new Queue<WorkItem>();
        private readonly WorkThreadPool pool = new WorkThreadPool();
        private int running;
        private bool paused;

        public int ConcurrentLimit { get; set; } = 4;
        public WorkThreadPool WorkerPool { get { return pool; } }

        public event EventHandler<ChangedWorkItemStateEventArgs> ChangedWorkItemState;
        public event EventHandler<ResourceExceptionEventArgs> WorkerException;

        public void Add(WorkItem item)
        {
            lock (pending) pending.Enqueue(item);
            SetState(item, WorkItemState.Queued);
            Dispatch();
        }

        public void Pause() { lock (pending) paused = true; }

        public void Resume()
        {
            lock (pending) paused = false;
            Dispatch();
        }

        private void Dispatch()
        {
            while (true)
            {
                WorkItem item;
                lock (pending)
                {
                    if (paused || pending.Count == 0 || running >= Math.Max(1, ConcurrentLimit)) return;
                    item = pending.Dequeue();
                    running++;
                }
                pool.Run(() => Execute(item));
            }
        }

        private void Execute(WorkItem item)
        {
            try
            {
                SetState(item, WorkItemState.Running);
                item.Perform();
                SetState(item, WorkItemState.Completed);
            }
            catch (Exception ex)
            {
                SetState(item, WorkItemState.Failing);
                WorkerException?.Invoke(this, new ResourceExceptionEventArgs(item, ex));
            }
            finally
            {
                lock (pending) running--;
            }
            Dispatch();
        }

        private void SetState(WorkItem item, WorkItemState state)
        {
            item.State = state;
            ChangedWorkItemState?.Invoke(this, new ChangedWorkItemStateEventArgs(item));
        }
    }
}
