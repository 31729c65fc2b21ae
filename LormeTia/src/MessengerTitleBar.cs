/*
 * Wraps one eMessengerTitleBar value in its settable MessageType property.
 */
namespace LormeTia;

public class MessengerTitleBar
{
#region Public Properties

    public eMessengerTitleBar MessageType { get; set; }

#endregion Public Properties
}
