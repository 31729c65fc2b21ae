/*
 * Builds the page from its compiled XAML and binds it to a view model from the default container,
 * so that failures in either step are reported to App Center instead of thrown.
 */
using NormeVia.ViewModels.Inventory;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using System;
using Xamarin.CommunityToolkit.Effects;
using Xamarin.Forms.Xaml;


namespace LanviVel.Views.Inventory
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class InventoryCountPage
    {
        #region Constructors
        public InventoryCountPage()
        {
            try
            {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<InventoryCountPageViewModel>();
            }
            catch (Exception ex)
            {

                // The exception is not rethrown, so the page is still returned, possibly without a
                // binding context.
                Crashes.TrackError(ex);


            }


        }
        #endregion

    }
}
