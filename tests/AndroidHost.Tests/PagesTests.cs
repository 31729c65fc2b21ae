using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using CommunityToolkit.Mvvm.DependencyInjection;
using LanviVel.Views.OrderEntry;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Internals;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>Every page and view of LanviVel opens in the host with no XAML error and no binding that names nothing; the order entry button row opens gratuity and discount only where they are allowed.</summary>
    public class PagesTests
    {
        /// <summary>The App with one page shown at start instead of the connection check.</summary>
        private sealed class PageApp : LanviVel.App
        {
            private readonly Type type;
            public PageApp(Type type) => this.type = type;

            protected override void OnStart()
            {
                var created = Activator.CreateInstance(type);
                MainPage = new NavigationPage(created as Page ?? new ContentPage { Title = type.Name, Content = (View)created });
            }
        }

        /// <summary>
        /// Pages and views not yet whole (README, "Parts not whole yet"), left out of this test: none now.
        /// </summary>
        private static readonly string[] NotWhole = { };

        public static IEnumerable<object[]> Screens() =>
            typeof(LanviVel.App).Assembly.GetTypes()
                .Where(t => (typeof(Page).IsAssignableFrom(t) || typeof(ContentView).IsAssignableFrom(t)) && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null && !NotWhole.Contains(t.Name))
                .Select(t => new object[] { t.FullName });

        [Theory]
        [MemberData(nameof(Screens))]
        public void OpensWithoutXamlOrBindingErrors(string typeName)
        {
            Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".json"));
            Environment.SetEnvironmentVariable("APPCENTER_STDERR", "1");
            var problems = new List<string>();
            var listener = new DelegateLogListener((category, message) => { if (category == "Binding") problems.Add(message); });
            Log.Listeners.Add(listener);
            var errors = new StringWriter();
            var stderr = Console.Error;
            Console.SetError(errors);
            try
            {
                var type = typeof(LanviVel.App).Assembly.GetType(typeName);
                new Host(new StringWriter()).Run(() => new PageApp(type), new StringReader("quit\n"));
            }
            finally
            {
                Console.SetError(stderr);
                Log.Listeners.Remove(listener);
            }
            problems.AddRange(errors.ToString().Split('\n').Where(l => l.Contains("Xaml") && l.Contains("Exception")));
            Assert.Empty(problems);
        }

        /// <summary>
        /// The one-row layout of the order entry buttons on an open order, for a user with or
        /// without the gratuity permission, on an order that the discount is or is not enabled for.
        /// </summary>
        [Theory]
        [InlineData(false)]
        [InlineData(true)]
        public void TheButtonRowsGratuityAndDiscountOpenTheirPagesOnlyWhereAllowed(bool allowed)
        {
            PageApp app = null;
            new Host(new StringWriter()).Run(() => app = new PageApp(typeof(ButtonsView)), new StringReader("quit\n"));
            var view = (ButtonsView)((ContentPage)((NavigationPage)app.MainPage).RootPage).Content;
            Ioc.Default.GetRequiredService<NormeVia.IRepository>().CurrentUser = new LormeTia.User { CurrentPermission = new LormeTia.Permission { OrderEntryScreenGratuityButton = allowed } };
            var viewModel = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            viewModel.GratuityButtonVisible = viewModel.DiscountButtonVisible = true;
            viewModel.DiscountButtonEnabled = allowed;
            typeof(ButtonsView).GetMethod("InitializeLayout", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(view, null);
            view.BindingContext = viewModel;
            var buttons = ((Grid)view.Content).Children;
            // Columns 5 and 6: gratuity and discount; a button is tapped only if it shows and is enabled.
            bool Tap(View button)
            {
                if (!button.IsVisible || !button.IsEnabled) return false;
                ((IButtonController)button).SendClicked();
                return true;
            }
            Assert.Equal(allowed, Tap(buttons[5]) && viewModel.GratuityVisible);
            Assert.Equal(allowed, Tap(buttons[6]) && viewModel.DiscountsVisible);
        }
    }
}
