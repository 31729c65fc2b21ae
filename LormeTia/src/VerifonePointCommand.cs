namespace LormeTia;

/// <summary>
/// Command of a Verifone Point request; no caller names a member yet.
/// </summary>
public enum VerifonePointCommand : int
{
}
