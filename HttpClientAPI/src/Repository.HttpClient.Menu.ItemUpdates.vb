' These methods call a remote menu service over HTTP and turn its JSON replies into menu objects
' or status values. Each one builds its URL from the shared BaseAddress, the "menu/" segment and
' GetAsyncMethodName applied to its own name, sends a GET or a JSON POST, and reads the body
' through the shared serializer. None of them throws to the caller: any exception is passed to
' WriteErrorLog and a fallback value is returned instead. The methods share no state beyond these
' class members, so they can be called in any order.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


#Region "Menu"


    ''' <summary>
    ''' Returns the revenue centers for a store, or an empty list if the request or parsing fails.
    ''' </summary>
    Public Async Function GetRevenueCenters(Optional storeId As String = "") As Task(Of IEnumerable(Of RevenueCenter))

        Dim result As IEnumerable(Of RevenueCenter)

        Try
            ' The store id is appended as it stands, so "42" gives "?storeId=42", and the default
            ' empty id still sends "storeId=" with no value.
            Dim p = "storeId=" & storeId

            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(GetRevenueCenters)) & "?" & p)
            ' A non-success status throws here, which sends it to the catch block rather than
            ' trying to parse an error body.
            response.EnsureSuccessStatusCode()
            ' The body is read as a stream and parsed through JsonTextReader, which avoids
            ' building the whole response as a string first.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using jr = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of IEnumerable(Of RevenueCenter))(jr)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            ' A fresh empty list means callers can enumerate the result without checking for
            ' Nothing.
            result = New List(Of RevenueCenter)
        End Try

        Return result

    End Function
    ''' <summary>
    ''' Takes no parameters and returns every regular menu entry, or an empty list on any failure.
    ''' </summary>
    Public Async Function RegularMenuAll() As Task(Of IEnumerable(Of RegularMenu))

        Dim result As IEnumerable(Of RegularMenu)

        Try
            Dim response = Await HttpClient.GetAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(RegularMenuAll)))
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using jr = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of IEnumerable(Of RegularMenu))(jr)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            result = New List(Of RegularMenu)
        End Try

        Return result

    End Function
    ''' <summary>
    ''' Posts the item as JSON and returns the integer the service sends back.
    ''' </summary>
    Public Async Function UpdateRegularMenuItem(regularMenuItem As RegularMenu) As Task(Of Integer)

        Dim result As Integer
        Try
            ' Uses JsonConvert's default settings here, while the reply is read with the class's
            ' serializer instance.
            Dim p = JsonConvert.SerializeObject(regularMenuItem)
            Dim c = New StringContent(p, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(UpdateRegularMenuItem)), c)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using jr = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of Integer)(jr)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            ' Nothing becomes 0 for an Integer, so a 0 result can mean either a failure or a
            ' server reply of 0.
            result = Nothing
        End Try

        Return result

    End Function
    ''' <summary>
    ''' Posts a new bar menu item using the same JSON POST pattern and returns the service's integer
    ''' reply, or 0 on failure.
    ''' </summary>
    Public Async Function AddBarMenuItem(barMenu As BarMenu) As Task(Of Integer)
        Dim result As Integer
        Try
            Dim p = JsonConvert.SerializeObject(barMenu)
            Dim c = New StringContent(p, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(AddBarMenuItem)), c)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using jr = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of Integer)(jr)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            result = Nothing
        End Try

        Return result

    End Function
    ''' <summary>
    ''' Same JSON POST as AddBarMenuItem, but the reply is read as a Boolean.
    ''' </summary>
    Public Async Function UpdateBarMenuItem(barMenu As BarMenu) As Task(Of Boolean)

        Dim result As Boolean
        Try
            Dim p = JsonConvert.SerializeObject(barMenu)
            Dim c = New StringContent(p, System.Text.Encoding.UTF8, "application/json")

            Dim response = Await HttpClient.PostAsync(BaseAddress & "menu/" & GetAsyncMethodName(NameOf(UpdateBarMenuItem)), c)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New StreamReader(stream)
                    Using jr = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of Boolean)(jr)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            ' Nothing becomes False for a Boolean, so a failed call looks the same as a service
            ' reply of false.
            result = Nothing
        End Try

        Return result

    End Function


#End Region

End Class
