namespace LormeTia;

/// <summary>
/// What a MessengerCustomerInfo message tells the customer info screen.
/// </summary>
public enum eMessengerCustomerInfo : int
{
    AttachProperties,
    NextField,
    PhoneNumberText,
    RequestFocus,
}
