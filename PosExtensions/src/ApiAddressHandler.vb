Imports System.Net.Http

''' <summary>
''' Sends each request of an outside service's client to another address (the same path and
''' query under the given base), e.g. Twilio's requests to the stand-in that a setting names.
''' </summary>
Public Class ApiAddressHandler
    Inherits DelegatingHandler

    Private ReadOnly _baseAddress As Uri

    Public Sub New(baseAddress As String)
        MyBase.New(New HttpClientHandler())
        _baseAddress = New Uri(baseAddress)
    End Sub

    Protected Overrides Function SendAsync(request As HttpRequestMessage, cancellationToken As Threading.CancellationToken) As Task(Of HttpResponseMessage)
        Try
            request.RequestUri = New Uri(_baseAddress, request.RequestUri.PathAndQuery)
        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
        Return MyBase.SendAsync(request, cancellationToken)
    End Function
End Class
