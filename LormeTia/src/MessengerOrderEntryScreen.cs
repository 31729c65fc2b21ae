/*
 * Wraps one eMessengerOrderEntryScreen value in its settable MessageType property.
 */
namespace LormeTia;

public class MessengerOrderEntryScreen
{
#region Public Properties

    public eMessengerOrderEntryScreen MessageType { get; set; }

#endregion Public Properties
}
