Imports System.Collections.Concurrent
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Stands for the cloud service in these tests: an HTTP listener on 127.0.0.1 (a free port) that
''' records every request and answers each with the next queued reply (404 when none is queued).
''' </summary>
Public NotInheritable Class LocalCloudService
    Implements IDisposable

    Public Class ReceivedRequest
        Public Property Method As String
        Public Property Path As String
        Public Property ContentType As String
        Public Property Body As String
        Public Property Headers As NameValueCollection
    End Class

    Private ReadOnly _listener As New HttpListener
    Private ReadOnly _replies As New ConcurrentQueue(Of KeyValuePair(Of Integer, String))

    Public ReadOnly Property Requests As New ConcurrentQueue(Of ReceivedRequest)
    Public ReadOnly Property Port As Integer

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        _listener.Start()
        Task.Run(AddressOf Serve)
    End Sub

    ''' <summary>
    ''' The url that the settings give the client: this machine, under a path that holds one of the
    ''' service names the client's url check asks for (its requests use absolute paths).
    ''' </summary>
    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & Port & "/cloudservice2"
        End Get
    End Property

    Public Sub Reply(status As Integer, body As String)
        _replies.Enqueue(New KeyValuePair(Of Integer, String)(status, body))
    End Sub

    Private Async Function Serve() As Task
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = Await _listener.GetContextAsync()
            Catch ex As Exception
                Return
            End Try
            Dim body As String
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                body = Await reader.ReadToEndAsync()
            End Using
            ' Recorded before the reply goes out, so a caller that has its answer sees the request.
            Requests.Enqueue(New ReceivedRequest With {.Method = context.Request.HttpMethod,
                             .Path = context.Request.Url.PathAndQuery, .ContentType = context.Request.ContentType,
                             .Body = body, .Headers = context.Request.Headers})
            Dim reply As KeyValuePair(Of Integer, String)
            If Not _replies.TryDequeue(reply) Then reply = New KeyValuePair(Of Integer, String)(404, "")
            Dim bytes = Encoding.UTF8.GetBytes(reply.Value)
            context.Response.StatusCode = reply.Key
            context.Response.ContentType = "application/json"
            context.Response.ContentLength64 = bytes.Length
            Await context.Response.OutputStream.WriteAsync(bytes, 0, bytes.Length)
            context.Response.Close()
        End While
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class
