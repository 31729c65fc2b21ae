/*
 * Code-behind for a compiled XAML view that does nothing but build its layout from the markup,
 * with no state or logic of its own.
 */
using Xamarin.CommunityToolkit.UI.Views;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using ZXing;
using ZXing.Common;
using System.Net;
using static System.Net.WebRequestMethods;
using CommunityToolkit.Mvvm.Messaging;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsResponseView : ContentView
    {
        public CreditCardsResponseView()
        {
            // Loads the paired XAML, so named elements stay null until this call returns.
            InitializeComponent();
        }
    }
}
