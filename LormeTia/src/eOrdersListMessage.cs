namespace LormeTia;

/// <summary>
/// What an OrdersListMessage tells the orders list; no sender names a member yet.
/// </summary>
public enum eOrdersListMessage : int
{
}
