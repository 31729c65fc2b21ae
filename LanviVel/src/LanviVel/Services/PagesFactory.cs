/*
 * Pushes, pops and removes pages on the app's main NavigationPage. Pages are created by
 * reflection, and when caching is on, one instance is kept per page type. GetNavigation casts
 * Application.Current.MainPage once and keeps the result in a static field. GetPage builds or
 * reuses the page. Each async method runs its navigation step on the main thread. Every method
 * catches its exceptions, reports them to App Center Crashes and returns null, default or a
 * completed task instead of rethrowing.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Microsoft.AppCenter.Crashes;
using Xamarin.Essentials;
using Xamarin.Forms;

namespace LanviVel.Services
{
    public static class PagesFactory
    {
        /// <summary>
        /// Set by the first successful cast and returned from then on, so a later change to
        /// MainPage is not seen here.
        /// </summary>
        static Xamarin.Forms.NavigationPage navigation;
        /// <summary>
        /// Holds one page per type, filled only by GetPage when cachePages is true.
        /// </summary>
        static readonly Dictionary<Type, Page> pages = new Dictionary<Type, Page>();

        public static NavigationPage GetNavigation()
        {
            try
            {
                if (navigation == null)
                {
                    // The cast throws if MainPage is not a NavigationPage; the catch then returns
                    // the field, which is still null.
                    navigation = (Xamarin.Forms.NavigationPage)Application.Current.MainPage;
                }
                return navigation;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                return navigation;
            }
        }

        /// <summary>
        /// T needs a public parameterless constructor for Activator; otherwise the error is tracked
        /// and null is returned. With caching, every call for the same T returns the same instance.
        /// </summary>
        public static T GetPage<T>(bool cachePages = true) where T : Xamarin.Forms.Page
        {
            try
            {
                var key = typeof(T);
                if (cachePages)
                {
                    if (!pages.ContainsKey(key))
                    {
                        var page = (T)Activator.CreateInstance(key);
                        pages.Add(key, page);
                    }

                    return (T)pages[key];
                }
                // An uncached page is new on each call and is never stored.
                return Activator.CreateInstance(key) as T;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                return default(T);
            }
        }

        public static async Task PushAsync<T>(bool cachePages = true) where T : Xamarin.Forms.Page
        {
            try
            {
                // Navigation must touch the UI, so the push is marshalled to the main thread and
                // awaited there.
                await MainThread.InvokeOnMainThreadAsync(async () => {
                    await GetNavigation().PushAsync(GetPage<T>(cachePages));
                });

            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
            }
        }


        public static async Task PopAsync()
        {
            try
            {
                await MainThread.InvokeOnMainThreadAsync(async () => {
                    await GetNavigation().PopAsync();

                });
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
            }
        }


        public static async Task PopToRootAsync()
        {
            try
            {
                await MainThread.InvokeOnMainThreadAsync(async () => {
                    await GetNavigation().PopToRootAsync();
                });
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
            }
        }


        public static async Task PopThenPushAsync<T>() where T : Xamarin.Forms.Page
        {
            try
            {
                await MainThread.InvokeOnMainThreadAsync(async () => {
                    // The pop finishes before the push, and the pushed page always comes from the
                    // cache.
                    await GetNavigation().PopAsync();
                    await GetNavigation().PushAsync(GetPage<T>());
                });

            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
            }
        }


        public static async Task RemoveAsync<T>() where T : Xamarin.Forms.Page
        {
            try
            {
                await MainThread.InvokeOnMainThreadAsync(() => {
                    // RemovePage is given the cached instance of T, so it matches a page on the
                    // stack only if that page was pushed from the cache.
                    GetNavigation().Navigation.RemovePage(GetPage<T>() as Page);
                });
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
            }
        }
    }
}
