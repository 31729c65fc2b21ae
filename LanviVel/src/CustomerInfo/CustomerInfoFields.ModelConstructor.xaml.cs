/*
 * Builds the customer info fields page around a caller-supplied view model, which becomes the
 * binding context for the page's XAML.
 */
using LanviVel.Controls.CustomerInfoControl;
using LanviVel.Resources;
using LanviVel.Services;
using NormeVia.ViewModels.CustomerInfo;
using Syncfusion.SfAutoComplete.XForms;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    public partial class CustomerInfoFieldsPage : ContentPage
    {
        // Effective Tax Rate Popup for taxexempt and taxes logic
        EffectiveTaxRatePopup popup;

        #region ========================= >> Constructor(s) << ==================================
        public CustomerInfoFieldsPage(CustomerInfoViewModel customerInfoViewModel)
        {
            // Creates the controls declared in this page's XAML.
            InitializeComponent();
            
            // XAML bindings resolve against this view model; the constructor leaves popup null.
            BindingContext = customerInfoViewModel;
        }
        #endregion

    }
}
