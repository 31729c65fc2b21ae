using System;
using Xamarin.Forms;
using NormeVia.ViewModels.Base;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Syncfusion.SfAutoComplete.XForms;
using LormeTia;

namespace LanviVel.Views.OrderEntry
{
    /// <summary>
    /// Xaml view cs
    /// </summary>
    public partial class CombineOrdersPage_Phone : ContentPage
    {
        /// <summary>
        /// Constructor for view
        /// </summary>
        public CombineOrdersPage_Phone()
        {
            try
            {
                // Must run before BindingContext is set so the XAML bindings exist when the view
                // model is attached.
                InitializeComponent();

                // Set order entry viewmodel to handle all data used by this page
                BindingContext = Ioc.Default.GetRequiredService<NormeVia.ViewModels.OrderEntry.OrderEntryViewModel>();
            }
            catch (Exception exc)
            {
                // Failures in building the page or resolving the view model are reported to App
                // Center instead of thrown, so the page can still open, just without a binding
                // context.
                Microsoft.AppCenter.Crashes.Crashes.TrackError(exc);
            }
        }
    }
}
