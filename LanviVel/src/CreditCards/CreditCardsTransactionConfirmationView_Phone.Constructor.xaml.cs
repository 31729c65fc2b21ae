/*
 * Content view whose constructor only builds the controls declared in its paired XAML, compiled at
 * build time; it sets no BindingContext itself.
 */
using NormeVia.ViewModels.CreditCards;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsTransactionConfirmationView_Phone : ContentView
    {
        public CreditCardsTransactionConfirmationView_Phone()
        {
            InitializeComponent();
        }
    }
}
