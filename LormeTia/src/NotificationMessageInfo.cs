/*
 * Bundles a title, message text and a NotificationMessageType; both strings start empty rather
 * than null.
 */
namespace LormeTia;

public class NotificationMessageInfo
{
#region Public Properties

    public string Message { get; set; } = "";
    public NotificationMessageType MessageType { get; set; }
    public string Title { get; set; } = "";

#endregion Public Properties
}
