namespace LormeTia;

/// <summary>
/// What a MessengerEmployeeMessages message tells the employee messages screen.
/// </summary>
public enum eMessengerEmployeeMessages : int
{
    CancelAllPopups,
}
