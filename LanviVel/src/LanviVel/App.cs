using System;
using System.Runtime.CompilerServices;
using CommunityToolkit.Mvvm.Messaging;
using CommunityToolkit.Mvvm.DependencyInjection;
using LanviVel.Utilities;
using LanviVel.ViewModels;
using LanviVel.Views.Connection;
using LanviVel.Views.Main;
using LormeTia;
using Microsoft.AppCenter.Crashes;
using Microsoft.Extensions.DependencyInjection;
using NormeVia;
using NormeVia.ViewModels;
using NormeVia.ViewModels.BarcodeScannerPage;
using NormeVia.ViewModels.CreditCards;
using NormeVia.ViewModels.CustomerInfo;
using NormeVia.ViewModels.GiftCards;
using NormeVia.ViewModels.Inventory;
using NormeVia.ViewModels.OrderEntry;
using NormeVia.ViewModels.Settle;
using NormeVia.ViewModels.SmsEditor;
using Syncfusion.Licensing;
using Xamarin.Forms;

namespace LanviVel
{
    /// <summary>
    /// The application that the Android head creates. It registers the Syncfusion licence key, the
    /// application resources, and in Ioc.Default the Repository (with the data service client made
    /// from the saved connection setting) and every view model that the views resolve; then it
    /// shows the connection page, or the main page once the data service answers.
    /// </summary>
    public class App : Application
    {
        /// <summary>
        /// The services that Ioc.Default resolves; view models are single instances, so the
        /// messages that one registers reach the instance the views show.
        /// </summary>
        public static IServiceProvider ServiceProvider { get; private set; }

        public App()
        {
            try
            {
                SyncfusionLicenseProvider.RegisterLicense(SyncfusionUtilities.License.LicenseKey());

                Resources.MergedDictionaries.Add(new global::LanviVel.Resources.AppResources());
                Resources.MergedDictionaries.Add(new global::LanviVel.Resources.AppConverters());
                Resources.MergedDictionaries.Add(new global::LanviVel.Resources.AppMoreConverters());

                ServiceProvider = new ServiceCollection()
                    .AddSingleton<IRepository>(_ => new Repository(new HttpClientAPI.Repository(Utilities.SettingsHelpers.BaseAddress())))
                    .AddSingleton<ConnectionPageViewModel>()
                    .AddSingleton<ProgramInfoViewModel>()
                    .AddSingleton<MainWindowViewModel>()
                    .AddSingleton<LoginViewModel>()
                    .AddSingleton<SettingsEditorViewModel>()
                    .AddSingleton<NewOrderViewModel>()
                    .AddSingleton<OrderEntryViewModel>()
                    .AddSingleton<OrdersListViewModel>()
                    .AddSingleton<SeatingChartXamarinViewModel>()
                    .AddSingleton<SeatingChartDesignerViewModel>()
                    .AddSingleton<CustomerInfoViewModel>()
                    .AddSingleton<CreditCardsViewModel>()
                    .AddSingleton<SettleScreenViewModel>()
                    .AddSingleton<TimeClockViewModel>()
                    .AddSingleton<InventoryMainPageViewModel>()
                    .AddSingleton<InventoryCountPageViewModel>()
                    .AddSingleton<InventoryCountEditorPageViewModel>()
                    .AddSingleton<InventoryReceivePageViewModel>()
                    .AddSingleton<InventoryShrinkagePageViewModel>()
                    .AddSingleton<InventoryShrinkageEditorPageViewModel>()
                    .AddSingleton<InventoryNewItemPageViewModel>()
                    .AddSingleton<BarcodeScannerPageViewModel>()
                    .AddSingleton<SmsEditorViewModel>()
                    .AddSingleton<OnScreenKeyboardViewModel>()
                    .AddSingleton<OnScreenNumberPadViewModel>()
                    .AddSingleton<SubmitConfirmationViewModel>()
                    .AddSingleton<AgeVerificationViewModel>()
                    .AddSingleton<BarTabStartViewModel>()
                    .AddSingleton<CloudbedsViewModel>()
                    .AddSingleton<DateTimeSelectionViewModel>()
                    .AddSingleton<DeliveriesViewModel>()
                    .AddSingleton<EmployeeMessagesViewModel>()
                    .AddSingleton<GiftCardsViewModel>()
                    .AddSingleton<ManagerViewModel>()
                    .AddSingleton<MapControlViewModel>()
                    .AddSingleton<NoSaleViewModel>()
                    .AddSingleton<PayoutViewModel>()
                    .AddSingleton<ReservationsViewModel>()
                    .AddSingleton<RoomChargeViewModel>()
                    .AddSingleton<TableStatusViewModel>()
                    .AddSingleton<TransactionButtonsViewModel>()
                    .AddSingleton<UberEatsViewModel>()
                    .AddSingleton<WebOrderStatusViewModel>()
                    .BuildServiceProvider();
                Ioc.Default.ConfigureServices(ServiceProvider);
                // The saved card interface and the settle button setting are read by the settings
                // view model (LoadSettings): it is made with the first data load, not only when the
                // settings page opens.
                WeakReferenceMessenger.Default.Register<ViewModelInitialSetupMessage>(this, (r, m) => Ioc.Default.GetRequiredService<SettingsEditorViewModel>());
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }

        /// <summary>
        /// Whichever way the main page comes (here at start, or from the connection page after its
        /// test), the data load follows it, as the login view's sync asks for it.
        /// </summary>
        protected override void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            base.OnPropertyChanged(propertyName);
            if (propertyName == nameof(MainPage) && MainPage is NavigationPage navigation && (navigation.RootPage is MainPage || navigation.RootPage is MainPage_Phone))
                WeakReferenceMessenger.Default.Send(new StandardMessages.ReloadData());
        }

        /// <summary>
        /// With no saved address, or no answer from the data service, the connection page comes
        /// first; otherwise the main page with its login overlay.
        /// </summary>
        protected override async void OnStart()
        {
            try
            {
                if (await ConnectivityHelpers.ServiceCheck() == ConnectivityHelpers.ServiceCheckResult.ok)
                    MainPage = new NavigationPage(Device.Idiom == TargetIdiom.Phone ? new MainPage_Phone() : new MainPage());
                else
                    MainPage = new NavigationPage(new ConnectionPage());
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
