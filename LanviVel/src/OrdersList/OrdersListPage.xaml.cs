/*
 * Code-behind for an orders list page. The constructor sets an OrdersListViewModel resolved from
 * the default service container as the binding context and shows its status message. GetOrders
 * resolves the view model from the container again, resets ActiveOrderId to zero and asks it to
 * load orders for the given type. Exceptions from either path are reported to App Center Crashes
 * rather than rethrown.
 */
using NormeVia;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Syncfusion.DataSource;
using System;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LormeTia;
using LanviVel.ViewModels;
using Microsoft.Extensions.DependencyInjection;
using NormeVia.ViewModels;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListPage : ContentPage
    {
        public OrdersListPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if no OrdersListViewModel is registered. The catch
                // below then reports it and leaves the page without a binding context.
                BindingContext = Ioc.Default.GetRequiredService<OrdersListViewModel>();

                OrdersListViewModel? context = BindingContext as OrdersListViewModel;

                if (context != null) {
                    
                    context.StatusMessageVisible = true;
                }
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }


        public void GetOrders(int orderTypeId)
        {
            try
            {

                var ordersListViewModel = Ioc.Default.GetRequiredService<OrdersListViewModel>();
                ordersListViewModel.ActiveOrderId = 0;
                ordersListViewModel.GetOrdersCommandCalled(orderTypeId);
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }

        #region Init
        #endregion
    
    }
}
