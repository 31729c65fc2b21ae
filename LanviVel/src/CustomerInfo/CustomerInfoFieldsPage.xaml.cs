/*
 * Builds a customer-details form in code as one vertical stack of captioned fields, where every
 * caption and value comes from a binding path on the page's binding context. Captions bind to
 * properties named like text keys, so their text changes with the bound object. Phone fields bind
 * to top-level properties, the name fields bind through SelectedCustomer, and the street and city
 * fields bind through SelectedCustomerDetail. The bindings stay pending until a binding context is
 * assigned.
 */
using LormeTia;
using NormeVia;
using NormeVia.ViewModels.CustomerInfo;
using Syncfusion.SfAutoComplete.XForms;
using Syncfusion.SfNumericTextBox.XForms;
using Syncfusion.XForms.Border;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    using Xamarin.Forms.PlatformConfiguration;

    public partial class CustomerInfoFieldsPage : ContentPage
    {
        /// <summary>
        /// These controls are held in fields, while the other editors stay local, so they can still
        /// be reached after the layout is built. Each call to BuildCustomerFieldsLayout replaces
        /// them with new instances.
        /// </summary>
        private Editor txtPhone;
        private Editor txtAlternatePhone;
        private SfBorder bdAddresses;
        private CollectionView lvDeliveryZones;
        private SfBorder bdDeliveryZones;
        private SfAutoComplete txtAddressStreet;

        /// <summary>
        /// Returns a new StackLayout each call and also binds the page's own title and background.
        /// The caller decides where the layout is placed.
        /// </summary>
        private View BuildCustomerFieldsLayout()
        {
            this.SetBinding(TitleProperty, "TT_CUSTOMERINFORMATION");
            this.SetBinding(BackgroundColorProperty, "Dataservice.AppTheme.AppThemeDark");

            var layout = new StackLayout();
            // The stack uses the same theme colour as the page, so the form keeps that colour
            // wherever it is placed.
            layout.SetBinding(VisualElement.BackgroundColorProperty, "Dataservice.AppTheme.AppThemeDark");

            layout.Children.Add(CreateCaption("TT_PHONE"));
            txtPhone = new Editor();
            txtPhone.SetBinding(Editor.TextProperty, "PhoneNumberText");
            layout.Children.Add(txtPhone);

            layout.Children.Add(CreateCaption("TT_ALTERNATEPHONE"));
            txtAlternatePhone = new Editor();
            txtAlternatePhone.SetBinding(Editor.TextProperty, "AlternatePhoneText");
            layout.Children.Add(txtAlternatePhone);

            layout.Children.Add(CreateCaption("TT_LASTNAME"));
            var lastNameEditor = new Editor();
            lastNameEditor.SetBinding(Editor.TextProperty, "SelectedCustomer.LastName");
            layout.Children.Add(lastNameEditor);

            layout.Children.Add(CreateCaption("TT_FIRSTNAME"));
            var firstNameEditor = new Editor();
            firstNameEditor.SetBinding(Editor.TextProperty, "SelectedCustomer.FirstName");
            layout.Children.Add(firstNameEditor);

            layout.Children.Add(CreateCaption("TT_ADDRESS"));
            // The address list binds to SelectedCustomer.CustomerDetails. It is wrapped in an
            // SfBorder kept in bdAddresses, so the border, not the list, is the stack's child.
            var addressesView = new CollectionView();
            addressesView.SetBinding(ItemsView.ItemsSourceProperty, "SelectedCustomer.CustomerDetails");
            bdAddresses = new SfBorder { Content = addressesView };
            layout.Children.Add(bdAddresses);

            layout.Children.Add(CreateCaption("TT_DELIVERYCHARGE"));
            lvDeliveryZones = new CollectionView();
            lvDeliveryZones.SetBinding(ItemsView.ItemsSourceProperty, "DeliveryZonesList");
            bdDeliveryZones = new SfBorder { Content = lvDeliveryZones };
            layout.Children.Add(bdDeliveryZones);

            layout.Children.Add(CreateCaption("TT_STREETNUMBER"));
            var streetNumberEditor = new Editor();
            streetNumberEditor.SetBinding(Editor.TextProperty, "SelectedCustomerDetail.StreetNumber");
            layout.Children.Add(streetNumberEditor);

            layout.Children.Add(CreateCaption("TT_STREET"));
            txtAddressStreet = new SfAutoComplete();
            // Only the suggestion source is bound, one-way, so the control never writes back to
            // StreetsList. Its text is not bound here.
            txtAddressStreet.SetBinding(SfAutoComplete.DataSourceProperty, "StreetsList", BindingMode.OneWay);
            layout.Children.Add(txtAddressStreet);

            layout.Children.Add(CreateCaption("TT_ADDRESSLINE2"));
            var addressLine2Editor = new Editor();
            addressLine2Editor.SetBinding(Editor.TextProperty, "SelectedCustomerDetail.Street2");
            layout.Children.Add(addressLine2Editor);

            var addressLine3Layout = new StackLayout();
            addressLine3Layout.SetBinding(VisualElement.IsVisibleProperty, "CustomerInfoAddressLine3");
            addressLine3Layout.Children.Add(CreateCaption("TT_ADDRESSLINE3"));
            var addressLine3Editor = new Editor();
            addressLine3Editor.SetBinding(Editor.TextProperty, "SelectedCustomerDetail.Street3");
            addressLine3Layout.Children.Add(addressLine3Editor);
            layout.Children.Add(addressLine3Layout);

            layout.Children.Add(CreateCaption("TT_CITY"));
            var cityEditor = new Editor();
            cityEditor.SetBinding(Editor.TextProperty, "SelectedCustomerDetail.City");
            layout.Children.Add(cityEditor);

            return layout;
        }

        /// <summary>
        /// Makes a label whose Text is bound to the given path, not set to it. For example,
        /// "TT_CITY" shows the value of that property on the binding context.
        /// </summary>
        private static Label CreateCaption(string path)
        {
            var label = new Label();
            label.SetBinding(Label.TextProperty, path);
            return label;
        }
    }
}
