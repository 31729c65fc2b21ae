/*
 * Wraps one eMessengerLCDDisplay value in its settable MessageType property.
 */
namespace LormeTia;

public class MessengerLCDDisplay
{
#region Public Properties

    public eMessengerLCDDisplay MessageType { get; set; }

#endregion Public Properties
}
