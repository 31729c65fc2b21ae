namespace LormeTia;

/// <summary>
/// How a NotificationMessageInfo banner is shown. The main window colours Failure, Disabled,
/// Success, Warning, Security and EmployeeMessage; senders name some of these under other names,
/// which are the same values here.
/// </summary>
public enum NotificationMessageType : int
{
    Information,
    Success,
    Warning,
    Failure,
    Disabled,
    Security,
    EmployeeMessage,
    Confirm,
    OKOnly,
    Progress,
    Already_Enrolled_Letter,
    Info = Information,
    Notification = Information,
    Neutral = Information,
    Standard = Information,
    SuccessNotification = Success,
    WarningNotification = Warning,
    Alert = Warning,
    Error = Failure,
    ErrorMessage = Failure,
    Critical = Failure,
}
