// Stand-in for Xamarin.Essentials.MainThread: runs work on the host's main thread (Platform.Init).
using System;
using System.Threading;
using System.Threading.Tasks;

namespace Xamarin.Essentials
{
    public static class MainThread
    {
        /// <summary>
        /// Before Platform.Init any thread counts as main here; Xamarin.Essentials checks the real
        /// UI thread.
        /// </summary>
        public static bool IsMainThread => Platform.MainContext == null || Thread.CurrentThread.ManagedThreadId == Platform.MainThreadId;

        public static void BeginInvokeOnMainThread(Action action)
        {
            if (IsMainThread) action();
            else Platform.MainContext.Post(_ => action(), null);
        }

        public static Task InvokeOnMainThreadAsync(Action action) =>
            InvokeOnMainThreadAsync(() => { action(); return Task.CompletedTask; });

        public static Task InvokeOnMainThreadAsync(Func<Task> func)
        {
            if (IsMainThread) return func();
            var done = new TaskCompletionSource<bool>();
            Platform.MainContext.Post(async _ =>
            {
                try { await func(); done.SetResult(true); }
                catch (Exception ex) { done.SetException(ex); }
            }, null);
            return done.Task;
        }
    }
}
