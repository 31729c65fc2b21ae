/*
 * Hosts the phone order entry screen, bound to the same order entry view model from the service
 * container as the tablet page. It marks the view model as phone layout and pops navigation to the
 * root on a hide-order-entry message. Callers update the customer through the page, which forwards
 * to the view model via vm().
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
    public partial class OrderEntryPagePhone : ContentPage
    {
        public OrderEntryPagePhone()
        {
            try
            {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
                // The guest check shows its phone button row (menu, submit) by this flag.
                vm().XamarinIsPhone = true;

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

        /// <summary>
        /// A binding context of another type makes the cast throw, so the error is tracked and a
        /// fresh view model is returned.
        /// </summary>
        public OrderEntryViewModel vm()
        {
            try
            {
                return (OrderEntryViewModel)BindingContext;
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);

                // Customer updates made through this fallback instance do not reach the bound view
                // model.
                return new OrderEntryViewModel();
            }

        }

        /// <summary>
        /// Failures in the view model update are tracked and swallowed, so callers get no
        /// exception.
        /// </summary>
        public void UpdateCustomerId(int customerId, int deliveryZoneId, bool taxExemptCustomer)
        {
            try
            {
                vm().UpdateCustomerId(customerId, deliveryZoneId, taxExemptCustomer);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);

            }
        }
    }
}
