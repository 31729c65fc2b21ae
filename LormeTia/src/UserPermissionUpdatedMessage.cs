/*
 * Carries one user id as a plain int, zero unless it is set.
 */
namespace LormeTia;

public class UserPermissionUpdatedMessage
{
#region Public Properties

    public int UserId { get; set; }

#endregion Public Properties
}
