/*
 * Carries one order type id as a plain int, zero unless set.
 */
namespace LormeTia;

public class GetOrdersMessage
{
#region Public Properties

    public int OrderTypeId { get; set; }

#endregion Public Properties
}
