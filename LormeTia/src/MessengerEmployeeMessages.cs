/*
 * Wraps one eMessengerEmployeeMessages value in its settable MessageType property.
 */
namespace LormeTia;

public class MessengerEmployeeMessages
{
#region Public Properties

    public eMessengerEmployeeMessages MessageType { get; set; }

#endregion Public Properties
}
