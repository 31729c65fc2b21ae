/*
 * Carries one text string, which starts empty rather than null until set.
 */
namespace LormeTia;

public class SplashScreenUpdateMessage
{
#region Public Properties

    public string Text { get; set; } = "";

#endregion Public Properties
}
