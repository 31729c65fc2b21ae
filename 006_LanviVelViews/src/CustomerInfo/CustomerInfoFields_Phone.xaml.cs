using NormeVia.ViewModels.CustomerInfo;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo;

public partial class CustomerInfoFieldsPage_Phone : ContentPage
{
}
