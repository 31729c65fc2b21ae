namespace LormeTia;

/// <summary>
/// What a title bar button asks for; the power button sends xamarin, the name the login screen knows as LoginShutdownButtonClicked.
/// </summary>
public enum eMessengerTitleBar : int
{
    BackOffice,
    DatabaseSettings,
    LoginShutdownButtonClicked,
    MaximizeRestore,
    Minimize,
    MouseLeftButtonDown,
    xamarin = LoginShutdownButtonClicked,
}
