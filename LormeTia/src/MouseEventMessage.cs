/*
 * Holds five settable ints, dwFlags, dx, dy, cButtons and dwExtraInfo, each zero until assigned.
 */
namespace LormeTia;

public class MouseEventMessage
{
#region Public Properties

    public int cButtons { get; set; }
    public int dwExtraInfo { get; set; }
    public int dwFlags { get; set; }
    public int dx { get; set; }
    public int dy { get; set; }

#endregion Public Properties
}
