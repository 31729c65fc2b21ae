/*
 * Wraps one eMessengerCustomerInfo value in its settable MessageType property.
 */
namespace LormeTia;

public class MessengerCustomerInfo
{
#region Public Properties

    public eMessengerCustomerInfo MessageType { get; set; }

#endregion Public Properties
}
