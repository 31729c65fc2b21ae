/*
 * Loads the phone credit cards page and binds a container-supplied view model, reporting any
 * construction error to App Center instead of throwing.
 */
using System;
using NormeVia.ViewModels.CreditCards;
using Microsoft.Extensions.DependencyInjection;
using Xamarin.Forms.Xaml;
using NormeVia.ViewModels.Base;
using Microsoft.AppCenter.Crashes;
using Xamarin.Essentials;
using CommunityToolkit.Mvvm.DependencyInjection;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsPage_Phone
    {
        public CreditCardsPage_Phone()
        {
            try
            {
                InitializeComponent();
                // Throws when no view model is registered; the page then stays unbound.
                BindingContext = Ioc.Default.GetRequiredService<CreditCardsViewModel>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
