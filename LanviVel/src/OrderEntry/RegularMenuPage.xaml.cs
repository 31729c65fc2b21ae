/*
 * Builds the regular menu page from its compiled XAML and binds it to the order entry view model
 * taken from the shared service container; construction errors are reported to App Center rather
 * than thrown.
 */
using CommunityToolkit.Mvvm.DependencyInjection;
using NormeVia.ViewModels.Base;
using NormeVia.ViewModels.OrderEntry;
using Microsoft.AppCenter.Crashes;
using System;
using System.Collections.Concurrent;
using LormeTia;
using FontAwesome;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class RegularMenuPage
    {
        public RegularMenuPage()
        {
            try
            {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception e)
            {
                // The page is still returned after an error, possibly without its layout or
                // binding context.
                Crashes.TrackError(e);
            }
        }
    }
}
