/*
 * Builds the customer-details part of the phone order page in code: a vertical stack of entries
 * and an editor, two-way bound to the current order's customer, with labels bound to text
 * properties. Paths are strings resolved against the page's BindingContext at runtime, so a
 * renamed property breaks silently, not at compile time.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    public partial class OrderInfoPage_Phone : ContentPage
    {
        private View BuildCustomerDetailsSection()
        {
            var nameEntry = new Entry();
            // Two-way, so typing writes straight back to the customer. Unlike the other fields,
            // the name entry has no label above it.
            nameEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.Customer.FullNameText", BindingMode.TwoWay);

            var phoneLabel = new Label();
            phoneLabel.SetBinding(Label.TextProperty, "TT_PHONE");

            var phoneEntry = new Entry();
            phoneEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.Customer.PhoneNumberFormatted", BindingMode.TwoWay);

            var addressLabel = new Label();
            addressLabel.SetBinding(Label.TextProperty, "TT_ADDRESS");

            var streetEntry = new Entry();
            // The path runs through SelectedCustomerDetail, so the street shown and edited follows
            // whichever detail is currently selected.
            streetEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.Customer.SelectedCustomerDetail.Street", BindingMode.TwoWay);

            var notesLabel = new Label();
            notesLabel.SetBinding(Label.TextProperty, "TT_NOTES");

            var notesEditor = new Editor();
            notesEditor.SetBinding(Editor.TextProperty, "CurrentOrderInfo.Customer.AdditionalNotes", BindingMode.TwoWay);

            // Children order is the top-to-bottom order on screen, with each label directly above
            // its field.
            return new StackLayout
            {
                Children =
                {
                    nameEntry,
                    phoneLabel,
                    phoneEntry,
                    addressLabel,
                    streetEntry,
                    notesLabel,
                    notesEditor
                }
            };
        }
    }
}
