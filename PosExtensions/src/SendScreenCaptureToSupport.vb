''' <summary>
''' Carries a screen capture as raw bytes, with the reply-to email address and business name, as the
''' single argument SendScreenCaptureToSupport.Send takes.
''' </summary>
Public Class ScreenCaptureSubmissionInfo
    Public Property EmailReplyToAddress As String
    Public Property BusinessName As String
    Public Property ScreenCapture As Byte()
End Class

Public Class SendScreenCaptureToSupport

    Public Shared Async Function Send(screenCaptureSubmissionInfo As ScreenCaptureSubmissionInfo) As Task

    End Function


End Class
