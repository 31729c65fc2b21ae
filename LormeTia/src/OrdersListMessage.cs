/*
 * Wraps one eOrdersListMessage value in its settable MessageType property.
 */
namespace LormeTia;

public class OrdersListMessage
{
#region Public Properties

    public eOrdersListMessage MessageType { get; set; }

#endregion Public Properties
}
