' Sends order-entry reference data (removed-item reasons, void reasons and combo definitions) to a
' web service over the shared HttpClient and reads back its JSON reply. Each method serializes its
' argument with JsonConvert and posts to BaseAddress plus an orderentry route. It then turns a
' non-success status into an exception and streams the reply through the shared serializer. Any
' exception is logged through ErrorLog and mapped to a default result (0, False or an empty list),
' so callers cannot tell a failed call from a server that returned that value.
Imports System.Linq.Expressions
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports LormeTia
Imports AmigoPosInterfaces

Partial Public Class Repository


#Region "RemovedItemReason"

    ''' <summary>
    ''' Returns the ID the server assigns to the new reason, or 0 on failure, so callers must not
    ''' store 0 as a real ID.
    ''' </summary>
    Public Async Function InsertRemovedItemReasonAndReturnID(removedItemReason As RemovedItemReason) As Task(Of Integer)
        Try

            Dim jsonToSend = JsonConvert.SerializeObject(removedItemReason)
            Dim stringContent As New StringContent(jsonToSend, System.Text.Encoding.UTF8, "application/json")

            Dim asyncResponse = Await HttpClient.PostAsync(BaseAddress & "orderentry/InsertRemovedItemReasonAndReturnID", stringContent)

            ' Throws for any non-2xx status so the Catch logs it and returns the fallback instead
            ' of parsing an error body as an integer.
            asyncResponse.EnsureSuccessStatusCode() 'Do not remove

            ' Streams the body straight into the JSON reader instead of buffering it as a string;
            ' the Using chain disposes reader, StreamReader and stream only after the return value
            ' is deserialized.
            Using stream As IO.Stream = Await asyncResponse.Content.ReadAsStreamAsync,
            sr As New IO.StreamReader(stream),
            jtr As New JsonTextReader(sr)

                Return serializer.Deserialize(Of Integer)(jtr)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Failure sentinel, covering network errors, bad status and unparseable replies alike.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the server's Boolean verdict, but False also results from any exception, so False
    ''' does not separate a refused update from a failed call.
    ''' </summary>
    Public Async Function UpdateRemovedItemReason(removedItemReason As RemovedItemReason) As Task(Of Boolean)
        Try

            Dim jsonToSend = JsonConvert.SerializeObject(removedItemReason)
            Dim stringContent As New StringContent(jsonToSend, System.Text.Encoding.UTF8, "application/json")

            Dim asyncResponse = Await HttpClient.PostAsync(BaseAddress & "orderentry/UpdateRemovedItemReason", stringContent)

            asyncResponse.EnsureSuccessStatusCode() 'Do not remove

            Using stream As IO.Stream = Await asyncResponse.Content.ReadAsStreamAsync,
            sr As New IO.StreamReader(stream),
            jtr As New JsonTextReader(sr)

                Return serializer.Deserialize(Of Boolean)(jtr)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

#End Region


#Region "VoidReasons"


    ''' <summary>
    ''' Same flow as the removed-item insert: the server's new ID, or 0 when anything fails.
    ''' </summary>
    Public Async Function InsertVoidReasonAndReturnID(voidReason As VoidReason) As Task(Of Integer)
        Try

            Dim jsonToSend = JsonConvert.SerializeObject(voidReason)
            Dim stringContent As New StringContent(jsonToSend, System.Text.Encoding.UTF8, "application/json")

            Dim asyncResponse = Await HttpClient.PostAsync(BaseAddress & "orderentry/InsertVoidReasonAndReturnID", stringContent)

            asyncResponse.EnsureSuccessStatusCode() 'Do not remove

            Using stream As IO.Stream = Await asyncResponse.Content.ReadAsStreamAsync,
            sr As New IO.StreamReader(stream),
            jtr As New JsonTextReader(sr)

                Return serializer.Deserialize(Of Integer)(jtr)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

#End Region

#Region "Combos"

    ''' <summary>
    ''' Uses GET with no request body.
    ''' </summary>
    Public Async Function GetComboDefinitions() As Task(Of IEnumerable(Of Combo))

        Try


            Dim asyncResponse = Await HttpClient.GetAsync(BaseAddress & "orderentry/GetComboDefinitions")

            asyncResponse.EnsureSuccessStatusCode() 'Do not remove

            Using stream As IO.Stream = Await asyncResponse.Content.ReadAsStreamAsync,
            sr As New IO.StreamReader(stream),
            jtr As New JsonTextReader(sr)

                Return serializer.Deserialize(Of IEnumerable(Of Combo))(jtr)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list lets callers enumerate without a null check, but it looks the same as
            ' a server with no combos defined.
            Return New List(Of Combo)
        End Try
    End Function

    ''' <summary>
    ''' Posts the whole combo as JSON and returns the server-assigned ID, with 0 meaning the insert
    ''' failed.
    ''' </summary>
    Public Async Function InsertComboDefinitionAndReturnID(combo As Combo) As Task(Of Integer)
        Try

            Dim jsonToSend = JsonConvert.SerializeObject(combo)
            Dim stringContent As New StringContent(jsonToSend, System.Text.Encoding.UTF8, "application/json")

            Dim asyncResponse = Await HttpClient.PostAsync(BaseAddress & "orderentry/InsertComboDefinitionAndReturnID", stringContent)

            asyncResponse.EnsureSuccessStatusCode() 'Do not remove

            Using stream As IO.Stream = Await asyncResponse.Content.ReadAsStreamAsync,
            sr As New IO.StreamReader(stream),
            jtr As New JsonTextReader(sr)

                Return serializer.Deserialize(Of Integer)(jtr)

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function
#End Region

End Class
