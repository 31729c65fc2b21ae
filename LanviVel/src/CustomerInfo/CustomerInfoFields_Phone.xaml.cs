using NormeVia.ViewModels.CustomerInfo;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo;

public partial class CustomerInfoFieldsPage_Phone : ContentPage
{
    /// <summary>
    /// The "1 2 3" button puts the phone entry into number input: it gets the numeric keyboard
    /// and the focus, so the phone number can be typed at once.
    /// </summary>
    private void FirstNumberInputButton_Clicked(object sender, System.EventArgs e)
    {
        entryCustomerPhone.Keyboard = Keyboard.Numeric;
        entryCustomerPhone.Focus();
    }
}
