using NormeVia.ViewModels.CreditCards;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards;
public partial class CreditCardsTransactionConfirmationView : ContentView
{	
	/// <summary>
	/// Code-behind only loads the XAML; display logic lives in the bound view model.
	/// </summary>
	public CreditCardsTransactionConfirmationView()
	{
		// Must run first so named XAML elements exist before any use.
		InitializeComponent();
	}    
}
