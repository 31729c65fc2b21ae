' Extension methods that store and read an optional timeout on an HttpRequestMessage, kept in its
' Properties dictionary under one fixed key so that other code handling the same request can look
' it up.
Imports System.Net.Http
Module HttpRequestExtensions
    Private TimeoutPropertyKey As String = "RequestTimeout"
    <System.Runtime.CompilerServices.Extension>
    Public Sub SetTimeout(request As HttpRequestMessage, timeout As TimeSpan?)
        If request Is Nothing Then
            Throw New ArgumentNullException("request")
        End If
        request.Properties(TimeoutPropertyKey) = timeout
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function GetTimeout(
        request As HttpRequestMessage) _
        As TimeSpan?
        If request Is Nothing Then
            Throw New ArgumentNullException("request")
        End If
        Dim value As Object = Nothing
        ' A request that was never given a timeout, or was given Nothing, yields Nothing.
        If (request.Properties.TryGetValue(TimeoutPropertyKey, value)) Then
            Return CType(value, TimeSpan?)
        Else
            Return Nothing
        End If
    End Function
End Module
