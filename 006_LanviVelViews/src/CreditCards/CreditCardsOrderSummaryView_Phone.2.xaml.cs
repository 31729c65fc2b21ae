namespace LanviVel.Views.CreditCards
{
    using NormeVia.ViewModels.CreditCards;
    using Microsoft.Extensions.DependencyInjection;
    using Xamarin.Forms;
    using Xamarin.Forms.Xaml;

    [XamlCompilation(XamlCompilationOptions.Compile)]
    [XamlFilePath("Views\\CreditCards\\Phone\\CreditCardsOrderSummaryView_Phone.xaml")]
    public partial class CreditCardsOrderSummaryView_Phone : ContentView
    {
    }
}
