// Stand-in for Xamarin.Essentials.Platform: the host (stubs/AndroidHost) calls Init as MainActivity
// would, handing over its main thread.
using System.Threading;

namespace Xamarin.Essentials
{
    public static class Platform
    {
        internal static SynchronizationContext MainContext { get; private set; }
        internal static int MainThreadId { get; private set; } = -1;

        public static void Init(SynchronizationContext mainContext)
        {
            MainContext = mainContext;
            MainThreadId = Thread.CurrentThread.ManagedThreadId;
        }
    }
}
