''' <summary>
''' Plain property classes with no logic, shaped like one stored error-log record. Root carries the
''' log metadata and the logged exception as an Exc. Exc and the inner-exception classes use the
''' field names that a .NET Exception writes when it is serialized. InnerException refers to itself,
''' so a chain of any depth fits these types. Members typed Object accept whatever value the source
''' record holds.
''' </summary>
Public Class ErrorLogJson

    ''' <summary>
    ''' Top-level record; StackTrace is Object, so any stack-trace shape fits, unlike the string
    ''' form in Exc.
    ''' </summary>
    Public Class Root
        Public Property TimeStamp As DateTime
        Public Property Name As String
        Public Property Version As String
        Public Property MemberName As String
        Public Property ErrorDescription As String
        Public Property SourceFilePath As String
        Public Property SourceLineNumber As Integer
        Public Property OperatingSystem As String
        Public Property StackTrace As Object
        Public Property InnerException As String
        Public Property Id As Guid
        Public Property Exc As Exc
    End Class

    ''' <summary>
    ''' Holds one direct InnerException, plus a list form for exceptions that carry several inner
    ''' ones.
    ''' </summary>
    Public Class Exc
        Public Property ClassName As String
        Public Property Message As String
        Public Property Data As Object
        Public Property InnerException As InnerException
        Public Property HelpURL As Object
        Public Property StackTraceString As String
        Public Property RemoteStackTraceString As Object
        Public Property RemoteStackIndex As Integer
        Public Property ExceptionMethod As String
        Public Property HResult As Integer
        Public Property Source As String
        Public Property WatsonBuckets As Object
        Public Property InnerExceptions As List(Of InnerException)
    End Class

    ''' <summary>
    ''' Its own InnerException property nests the same type, so each level of an exception chain is
    ''' one more InnerException object.
    ''' </summary>
    Public Class InnerException
        Public Property ClassName As String
        Public Property Message As String
        Public Property Data As Object
        Public Property InnerException As InnerException
        Public Property HelpURL As Object
        Public Property StackTraceString As Object
        Public Property RemoteStackTraceString As Object
        Public Property RemoteStackIndex As Integer
        Public Property ExceptionMethod As Object
        Public Property HResult As Integer
        Public Property Source As Object
        Public Property WatsonBuckets As Object
        ''' <summary>
        ''' These two names keep a leading underscore and a double underscore so that they match the
        ''' serialized keys exactly.
        ''' </summary>
        Public Property _SafeSerializationManager As SafeSerializationManager
        Public Property CLR__SafeSerializationManager_RealType As String
    End Class

    ''' <summary>
    ''' Same members as InnerException; its nested InnerException property is typed InnerException,
    ''' not InnerException3.
    ''' </summary>
    Public Class InnerException3
        Public Property ClassName As String
        Public Property Message As String
        Public Property Data As Object
        Public Property InnerException As InnerException
        Public Property HelpURL As Object
        Public Property StackTraceString As Object
        Public Property RemoteStackTraceString As Object
        Public Property RemoteStackIndex As Integer
        Public Property ExceptionMethod As Object
        Public Property HResult As Integer
        Public Property Source As Object
        Public Property WatsonBuckets As Object
        Public Property _SafeSerializationManager As SafeSerializationManager
        Public Property CLR__SafeSerializationManager_RealType As String
    End Class


    ''' <summary>
    ''' Has no members, so entries in m_serializedStates carry no data into this model.
    ''' </summary>
    Public Class MSerializedState
    End Class

    Public Class SafeSerializationManager
        Public Property m_serializedStates As List(Of MSerializedState)
    End Class
End Class
