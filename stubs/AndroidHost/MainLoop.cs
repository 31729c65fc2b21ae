// Part of stubs/AndroidHost, the stand-in for the Android device: the UI thread's message loop.
using System;
using System.Collections.Concurrent;
using System.Threading;

namespace AndroidHost
{
    /// <summary>The host's main (UI) thread: work posted here runs one item at a time, in order.</summary>
    public sealed class MainLoop : SynchronizationContext
    {
        private readonly BlockingCollection<(SendOrPostCallback Callback, object State)> queue = new();

        public int ThreadId { get; } = Environment.CurrentManagedThreadId;
        public bool IsMainThread => Environment.CurrentManagedThreadId == ThreadId;
        public Action<Exception> OnError { get; set; } = ex => Console.Error.WriteLine(ex);

        public override void Post(SendOrPostCallback d, object state) => queue.Add((d, state));

        public override void Send(SendOrPostCallback d, object state)
        {
            if (IsMainThread) { d(state); return; }
            using var done = new ManualResetEventSlim();
            Post(s => { try { d(s); } finally { done.Set(); } }, state);
            done.Wait();
        }

        public void Post(Action action) => Post(_ => action(), null);

        /// <summary>Runs one posted item; false when none came within the timeout.</summary>
        public bool RunOne(int timeoutMs)
        {
            if (!queue.TryTake(out var item, timeoutMs)) return false;
            try { item.Callback(item.State); }
            catch (Exception ex) { OnError(ex); }
            return true;
        }

        /// <summary>Runs posted work until the queue has stayed empty for idleMs.</summary>
        public void RunUntilIdle(int idleMs)
        {
            while (RunOne(idleMs)) { }
        }
    }
}
