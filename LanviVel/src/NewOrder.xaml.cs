/*
 * Builds a compiled-XAML page whose binding context is a view model from the default service
 * container, logging and reporting construction errors instead of throwing them.
 */
using System;
using System.Diagnostics;
using NormeVia;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class NewOrder : ContentPage
    {
        public NewOrder()
        {
            try
            {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<NewOrderViewModel>();
            }
            catch(Exception e)
            {
                Debug.WriteLine("Error " + e.Message);
                // After a failure the page is still created, possibly without its content or
                // binding context.
                Crashes.TrackError(e);
            }
        }

    }

    
}
