/*
 * Wraps one eMessengerSeatingChartDesigner value in its settable MessageType property.
 */
namespace LormeTia;

public class MessengerSeatingChartDesigner
{
#region Public Properties

    public eMessengerSeatingChartDesigner MessageType { get; set; }

#endregion Public Properties
}
