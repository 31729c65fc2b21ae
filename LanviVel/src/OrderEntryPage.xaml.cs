/*
 * Hosts the tablet order entry screen, bound to the order entry view model taken from the default
 * service container. When the view model turns its return-to-inventory flag on, the page sends a
 * push message asking for the return-to-inventory page. When a hide-order-entry message arrives,
 * it pops navigation to the root. Setup errors are reported to crash tracking and swallowed.
 */
using static LormeTia.StandardMessages;
using LanviVel.Services;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using CommunityToolkit.Mvvm.Messaging;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrderEntryPage : ContentPage
    {
        public OrderEntryPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if the view model is not registered, which lands in
                // the catch and leaves the page without a binding context.
                var viewModel = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
                BindingContext = viewModel;

                // The return to inventory question, which the view model shows by
                // ReturnToInventoryVisible, is a page of its own on the tablet.
                viewModel.PropertyChanged += (s, e) =>
                {
                    // Only a change to true sends the push; clearing the flag sends nothing.
                    if (e.PropertyName == nameof(OrderEntryViewModel.ReturnToInventoryVisible) && viewModel.ReturnToInventoryVisible)
                        WeakReferenceMessenger.Default.Send(new XamarinPushMessage { PageType = XamarinPageType.ReturnToInventoryView });
                };

                WeakReferenceMessenger.Default.Register<XamarinHideOrderEntryMessage>(this, async (r, x) =>
                {
                    await PagesFactory.PopToRootAsync();
                });
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);

            }
        }
    }
}
