namespace LormeTia;

/// <summary>
/// Function of a Verifone Point request; no caller names a member yet.
/// </summary>
public enum VerifonePointFunctionType : int
{
}
