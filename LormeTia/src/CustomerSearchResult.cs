/*
 * Holds one customer match from a search: its id, first, last and full names, list display text,
 * street, and two phone numbers, each kept as both text and clean forms. It implements
 * INotifyPropertyChanged by declaring the event.
 */
using System.ComponentModel;

namespace LormeTia;

public class CustomerSearchResult : INotifyPropertyChanged
{
    public int CustomerDetailsId { get; set; }

    public string FirstName { get; set; }

    public string FullNameText { get; set; }

    public string CustomersListDisplay { get; set; }

    public string LastName { get; set; }

    public string PhoneNumberClean { get; set; }

    public string PhoneNumberText { get; set; }

    public string AlternatePhoneNumberText { get; set; }

    public string AlternatePhoneNumberClean { get; set; }

    public string Street { get; set; }
    public event PropertyChangedEventHandler PropertyChanged;
}
