/*
 * Wraps one eMessengerButtonSettings value in its settable MessageType property.
 */
namespace LormeTia;

public class MessengerButtonSettings
{
#region Public Properties

    public eMessengerButtonSettings MessageType { get; set; }

#endregion Public Properties
}
