/*
 * Code-behind for a Xamarin.Forms content view whose constructor only builds its XAML-compiled
 * controls.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class CreditCardsMainButtonsView_Phone : ContentView
{
	public CreditCardsMainButtonsView_Phone()
	{
        InitializeComponent();
    }
 }
