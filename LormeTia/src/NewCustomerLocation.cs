/*
 * Holds a customer id and a location's name, phone, extension and Enums.ePhoneNumberType value as
 * plain settable auto-properties, with no logic of their own.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace LormeTia
{
    public class NewCustomerLocation : INotifyPropertyChanged
    {
        public int LocationCustomerId { get; set; }
        public string LocationExtension { get; set; }
        public string LocationName { get; set; }
        public string LocationPhone { get; set; }
        public Enums.ePhoneNumberType PhoneNumberType { get; set; }
        public event PropertyChangedEventHandler? PropertyChanged;
    }
}
