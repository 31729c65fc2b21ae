namespace LormeTia;

/// <summary>
/// Kind of prep alert listed on a ticket; no caller names a member yet.
/// </summary>
public enum PrepAlertType : int
{
}
