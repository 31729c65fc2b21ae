namespace LormeTia;

/// <summary>
/// What a MessengerButtonSettings message tells the button settings screen.
/// </summary>
public enum eMessengerButtonSettings : int
{
    ShowEditor,
}
