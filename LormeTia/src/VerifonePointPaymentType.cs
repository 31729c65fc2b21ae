namespace LormeTia;

/// <summary>
/// Payment type of a Verifone Point request; no caller names a member yet.
/// </summary>
public enum VerifonePointPaymentType : int
{
}
