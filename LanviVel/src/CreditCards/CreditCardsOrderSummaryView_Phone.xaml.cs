/*
 * Defines a Xamarin.Forms content view, compiled from its XAML markup at build time, that shows
 * order details in a grid of labels plus one numeric text box. The constructor hands setup to
 * InitializeComponent. __InitComponentRuntime performs the same setup at runtime: it parses the
 * markup attached to this type, then binds each named element to a field by looking up its x:Name
 * in the view's name scope.
 */
using NormeVia.ViewModels.CreditCards;
using Syncfusion.Licensing;
using Xamarin.CommunityToolkit.Effects;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Microsoft.Extensions.DependencyInjection;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsOrderSummaryView_Phone : ContentView
    {
        public CreditCardsOrderSummaryView_Phone()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Works in two ordered phases, load then lookup. Calling it again points every listed
        /// field at an element in the newly loaded tree.
        /// </summary>
        void __InitComponentRuntime()
        {
            // Must run first: LoadFromXaml creates the elements and registers their x:Name values
            // in the name scope, so a FindByName call made before it would find nothing on a fresh
            // view.
            global::Xamarin.Forms.Xaml.Extensions.LoadFromXaml(this, typeof(CreditCardsOrderSummaryView_Phone));
            // Each lookup pairs an exact x:Name string with the element type declared in markup.
            // Renaming an element in the markup without changing the string here breaks that
            // field's match.
            grdOrderDetails = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Grid>(this, "grdOrderDetails");
            // The phone entry is a Syncfusion numeric text box, not a Label, so its type argument
            // differs from every other lookup.
            txtPhone = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Syncfusion.SfNumericTextBox.XForms.SfNumericTextBox>(this, "txtPhone");
            // The remaining lookups come in Text and Value label pairs that share a prefix, from
            // order id down to received. A new pair needs both names added here and in the markup.
            txtOrderIdText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtOrderIdText");
            txtOrderIdValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtOrderIdValue");
            txtOrderTypeText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtOrderTypeText");
            txtOrderTypeValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtOrderTypeValue");
            txtServerNameText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtServerNameText");
            txtServerNameValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtServerNameValue");
            txtTimeStartedText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtTimeStartedText");
            txtTimeStartedValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtTimeStartedValue");
            txtSubtotalText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtSubtotalText");
            txtSubtotalValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtSubtotalValue");
            txtMandatoryGratuityText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtMandatoryGratuityText");
            txtMandatoryGratuityValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtMandatoryGratuityValue");
            txtDiscountsText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtDiscountsText");
            txtDiscountsValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtDiscountsValue");
            txtSurchargeAmountText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtSurchargeAmountText");
            txtSurchargeAmountValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtSurchargeAmountValue");
            txtDeliveryChargeText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtDeliveryChargeText");
            txtDeliveryChargeValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtDeliveryChargeValue");
            txtTaxText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtTaxText");
            txtTaxValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtTaxValue");
            txtTotalText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtTotalText");
            txtTotalValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtTotalValue");
            // This is the final pair. The lookup order does not affect layout, because assigning
            // these fields only stores references.
            txtReceivedText = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtReceivedText");
            txtReceivedValue = global::Xamarin.Forms.NameScopeExtensions.FindByName<global::Xamarin.Forms.Label>(this, "txtReceivedValue");
        }
    }
}
