/*
 * Carries a single IsClockedIn flag, which stays false unless it is set.
 */
namespace LormeTia;

public class UserClockedInOutMessage
{
#region Public Properties

    public bool IsClockedIn { get; set; }

#endregion Public Properties
}
