#nullable enable
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using FontAwesome;
using Xamarin.Essentials;
using SettingsHelpers;
using NormeVia.ViewModels.CreditCards;

namespace LanviVel.Views.CreditCards;

public partial class CreditCardsMainButtonsView_Phone : ContentView
{
}
