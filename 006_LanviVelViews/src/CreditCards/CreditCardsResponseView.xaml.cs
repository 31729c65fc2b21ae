using Xamarin.CommunityToolkit.UI.Views;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LormeTia.Card;
using LormeTia.CartShopping;
using LormeTia.Invoice;
using LormeTia.PointOfSale;
using ZXing;
using ZXing.Common;
using Welsanex.PosExtensions;
using LanviVel.Views.Prompts;
using LormeTia.Prompt;
using LanviVel.Windows;
using LanviVel.Views.Printing;
using LormeTia.SalesList;
using LanviVel.Views.Carts;
using Welsanex.HttpClientAPI;
using LormeTia.Print;
using LanviVel.Views.Security;
using LormeTia.Security;
using LanviVel.Views.SalesList;
using LormeTia.Parameters;
using System.Net;
using static System.Net.WebRequestMethods;
using LanviVel.Views.Clients;
using LanviVel.Views.Reservation;
using CommunityToolkit.Mvvm.Messaging;
using LanviVel.Views.Refund;
using LanviVel.Views.Carts.CartsReportsForms;
using Welsanex.PosExtensions.ExtensionsObjects;
using LanviVel.Views.SalesList.Prices;
using LanviVel.Models.POS;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsResponseView : ContentView
    {
        /// <summary>
        /// Code-behind for a XAML view: layout and bindings come from the matching markup file,
        /// compiled ahead of time because of the XamlCompilation attribute, so markup errors
        /// surface at build rather than at load.
        /// </summary>
        public CreditCardsResponseView()
        {
            // Must run before any named element from the markup is touched, since those fields
            // stay null until it returns.
            InitializeComponent();
        }
    }
}
