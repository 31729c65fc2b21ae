/*
 * Builds the customer block of the order form: four entries stacked vertically, each bound two-way
 * to a path under CurrentOrderInfo.Customer on the binding context.
 */
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry;

#nullable disable
public partial class OrderInfoPage : ContentPage
{
  private View CreateCustomerInfoFields()
  {
    var nameEntry = new Entry();
    nameEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.Customer.FullNameText", BindingMode.TwoWay);

    var phoneEntry = new Entry();
    // The placeholder text is bound from a TT_PHONE property on the binding context, not set as a
    // literal; the name entry has no placeholder.
    phoneEntry.SetBinding(Entry.PlaceholderProperty, "TT_PHONE");
    phoneEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.Customer.PhoneNumberFormatted", BindingMode.TwoWay);

    var addressEntry = new Entry();
    addressEntry.SetBinding(Entry.PlaceholderProperty, "TT_ADDRESS");
    // The street entry goes through SelectedCustomerDetail, so it shows and edits whichever detail
    // is selected.
    addressEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.Customer.SelectedCustomerDetail.Street", BindingMode.TwoWay);

    var notesEntry = new Entry();
    notesEntry.SetBinding(Entry.PlaceholderProperty, "TT_NOTES");
    notesEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.Customer.AdditionalNotes", BindingMode.TwoWay);

    // Children appear top to bottom in the order they are added.
    var layout = new StackLayout();
    layout.Children.Add(nameEntry);
    layout.Children.Add(phoneEntry);
    layout.Children.Add(addressEntry);
    layout.Children.Add(notesEntry);
    return layout;
  }
}
