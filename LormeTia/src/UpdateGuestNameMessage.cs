/*
 * Pairs a guest id with a guest name that starts as an empty string.
 */
namespace LormeTia;

public class UpdateGuestNameMessage
{
#region Public Properties

    public int GuestId { get; set; }
    public string GuestName { get; set; } = "";
}
#endregion Public Properties
