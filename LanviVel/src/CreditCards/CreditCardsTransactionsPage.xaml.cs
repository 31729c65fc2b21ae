/*
 * Builds the credit card transactions page, binds it to a CreditCardsViewModel from the default
 * service container, and reports any construction failure to App Center rather than throwing it.
 */
using System;
using NormeVia.ViewModels.CreditCards;
using CommunityToolkit.Mvvm.DependencyInjection;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsTransactionsPage : ContentPage
    {
    	public CreditCardsTransactionsPage()
    	{
            try
            {
                InitializeComponent();
                // GetRequiredService throws if no CreditCardsViewModel is registered, so that
                // failure is caught and reported below.
                BindingContext = Ioc.Default.GetRequiredService<CreditCardsViewModel>();
            }
            catch( Exception ex )
            {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(ex);
            }
        }
    }
}
