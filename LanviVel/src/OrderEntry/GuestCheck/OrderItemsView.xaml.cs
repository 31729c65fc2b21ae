/*
 * Scrolls this guest-check list to the selected entry whenever a
 * GuestCheckScrollToSelectedItemMessage arrives, taking the selection from the order-entry view
 * model in the service container. Errors are reported to App Center instead of being thrown.
 */
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using CommunityToolkit.Mvvm.Messaging;
using Microsoft.AppCenter.Crashes;
using Microsoft.Extensions.DependencyInjection;
using System;
using System.Linq;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.GuestCheck;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class OrderItemsView : ContentView
{
    public OrderItemsView()
    {
        try
        {
            InitializeComponent();

            // The default messenger keeps only a weak reference to this view, so the registration
            // alone does not keep it alive.
            WeakReferenceMessenger.Default.Register<GuestCheckScrollToSelectedItemMessage>(
                this, (r, x) =>
                {
                    ScrollToSelectedOrderItem();
                });
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }
    }
    private void ScrollToSelectedOrderItem()
    {
        OrderEntryViewModel vm;
        try
        {
            vm = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            var foundedItem = vm.SimpleGuestCheck
                .Where(x => x.OrderItemGuid == vm.SelectedOrderItem.OrderItemGuid).FirstOrDefault();

            // Runs on the UI thread because the message may be sent from any thread, and list
            // layout can only be touched there.
            Device.BeginInvokeOnMainThread(() =>
            {
                var myIndex = lvSimpleGuestCheck.DataSource.DisplayItems.IndexOf(vm.SelectedSimpleGuestCheckInfo);
                // IndexOf gives -1 when the selected entry is not among the displayed rows, so no
                // scroll happens; otherwise it jumps to that row without animation.
                if (myIndex >= 0)
                {
                    (lvSimpleGuestCheck.LayoutManager as Syncfusion.ListView.XForms.LinearLayout).ScrollToRowIndex(myIndex, false);
                }
            });
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }
    }
}
