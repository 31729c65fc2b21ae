using CommunityToolkit.Mvvm.DependencyInjection;

namespace LanviVel
{
    /// <summary>
    /// Helpers for views that act on the app's shared view models.
    /// </summary>
    public static class MobileHelper
    {
        /// <summary>
        /// The view model registered in the shared Ioc container; throws if none was registered.
        /// </summary>
        public static T GetViewModel<T>() where T : class
        {
            return Ioc.Default.GetRequiredService<T>();
        }
    }
}
