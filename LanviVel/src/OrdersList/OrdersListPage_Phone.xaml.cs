/*
 * Builds the phone layout of an orders list page and binds it to an OrdersListViewModel taken from
 * the app's service container. GetOrders asks that view model to load orders of a given type. Both
 * methods send any exception to App Center crash reporting instead of letting it propagate.
 */
using LanviVel.Services;
using LanviVel.ViewModels;
using LanviVel.Views.OrdersList;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using CommunityToolkit.Mvvm.DependencyInjection;
using NormeVia;
using LormeTia;
using Microsoft.AppCenter.Crashes;
using System.Collections.Concurrent;
using System.Timers;
using CommunityToolkit.Mvvm.Input;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Essentials;
using Timer = System.Timers.Timer;

namespace LanviVel.Views.OrdersList;
[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class OrdersListPage_Phone : ContentPage
{
    public OrdersListPage_Phone()
    {
        try
        {
            InitializeComponent();

            // GetRequiredService throws if OrdersListViewModel is not registered, and the catch
            // below then leaves the page without a binding context.
            this.BindingContext = Ioc.Default.GetRequiredService<OrdersListViewModel>();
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
            // The view model is resolved again rather than read from BindingContext, so it is the
            // page's own view model only if the container returns a shared instance.
            var viewModel = Ioc.Default.GetRequiredService<OrdersListViewModel>();
            viewModel.ActiveOrderId = 0;
            viewModel.GetOrdersCommandCalled(orderTypeId);
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }
    }

        #region Public Constructors
        #endregion
    
    }
