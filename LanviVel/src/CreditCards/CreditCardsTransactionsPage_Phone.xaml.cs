/*
 * Loads the phone page's XAML, then binds it to a CreditCardsViewModel taken from the default Ioc
 * container; any failure is reported to App Center Crashes rather than thrown.
 */
using Microsoft.AppCenter.Crashes;
using NormeVia.ViewModels.CreditCards;
using System;
using CommunityToolkit.Mvvm.DependencyInjection;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsTransactionsPage_Phone : Xamarin.Forms.ContentPage
    {
        public CreditCardsTransactionsPage_Phone()
        {
            try
            {

                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<CreditCardsViewModel>();
            }
            catch (Exception ex)
            {
                // Construction still completes, so the page may show without content or a binding
                // context.
                Crashes.TrackError(ex);
            }
        }


    }
}
