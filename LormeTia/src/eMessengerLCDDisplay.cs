namespace LormeTia;

/// <summary>
/// What a MessengerLCDDisplay message tells the customer display.
/// </summary>
public enum eMessengerLCDDisplay : int
{
    OrderEntry,
}
