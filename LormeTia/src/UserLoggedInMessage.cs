/*
 * Carries a single User value in one settable property, with nothing else.
 */
namespace LormeTia;

public class UserLoggedInMessage
{
#region Public Properties

    public User User { get; set; }

#endregion Public Properties
}
