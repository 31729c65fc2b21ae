namespace LormeTia;

/// <summary>
/// Whether a guest check is still open; the orders lists pick their icon by it.
/// </summary>
public enum GuestCheckStatus : int
{
    Open,
}
