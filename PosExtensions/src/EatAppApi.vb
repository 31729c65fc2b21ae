Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports Newtonsoft.Json

Public Class EatAppApi

    ''' <summary>
    ''' CLng rounds the fractional seconds to the nearest whole, with ties going to even, so 86400.5
    ''' becomes 86400 and 86401.5 becomes 86402.
    ''' </summary>
    Public Function ConvertToEpochTime(localTime As DateTime) As Long
        ' Convert the local time to UTC.
        Dim utcTime As DateTime = localTime.ToUniversalTime()

        ' Define the Unix epoch (January 1, 1970).
        Dim unixEpoch As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)

        ' Calculate the difference in seconds between the UTC time and the Unix epoch.
        Dim epochTime As Long = CLng((utcTime - unixEpoch).TotalSeconds)

        Return epochTime
    End Function


    Public Function GetCurrentPacificTime() As DateTime
        ' On Windows, "Pacific Standard Time" works. If running on Linux/macOS, try "America/Los_Angeles".
        Dim pacificTimeZone As TimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById("Pacific Standard Time")

        ' Get the current time in LOCAL timezone and convert it to Pacific Time
        Return TimeZoneInfo.ConvertTime(DateTime.Now, TimeZoneInfo.Local, pacificTimeZone)
    End Function

    Public Function GetCurrentPacificTimeAsEpoch() As Long
        Return ConvertToEpochTime(DateTime.Now)
    End Function


    Public Async Function PostTicket(rowGuid As String, isNew As Boolean) As Task

        Try

            Dim getUrl As String = "https://api.eat-sandbox.co/services/pos/v3/webhooks/open_pos"
            Dim ticketPostPayload As String = File.ReadAllText("C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\EatApp\Data\SampleEatAppTicket.json")
            Dim currentEpochTime As Long = GetCurrentPacificTimeAsEpoch()
            ' Every occurrence of this literal in the sample text is swapped for the current
            ' epoch. If the sample lacks it, the ticket is sent unchanged.
            ticketPostPayload = ticketPostPayload.Replace("1738736357", currentEpochTime.ToString)

            ' Parsing here throws on malformed JSON, so a bad sample never gets posted. The
            ' indented copy is only for display and the file; the unformatted text is what gets
            ' sent.
            Dim formattedPostPayload As String = JsonConvert.SerializeObject(JsonConvert.DeserializeObject(ticketPostPayload), Formatting.Indented)

            Console.WriteLine(formattedPostPayload)

            File.WriteAllText("C:\Users\PosUser\Desktop\FormattedSampleEatAppTicket.json", formattedPostPayload)

            ' Generated from https://developers.eatapp.co/reference/setup
            Dim apiKey As String = "YOUR_EATAPP_API_KEY"
            Using client As New HttpClient()
                client.DefaultRequestHeaders.Add("Accept", "application/json")
                client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", apiKey)
                Dim jsonContent As New StringContent(ticketPostPayload, Encoding.UTF8, "application/json")
                Dim response As HttpResponseMessage = Await client.PostAsync(getUrl, jsonContent)
                ' A non-success status does not throw by itself, so rejected replies are printed
                ' and then raised here so they reach the error log.
                If response.IsSuccessStatusCode Then
                    Console.WriteLine(Await response.Content.ReadAsStringAsync())
                Else
                    Console.WriteLine(Await response.Content.ReadAsStringAsync())
                    response.EnsureSuccessStatusCode()
                End If
            End Using
        Catch ex As Exception
            ' File, time zone, parse and network failures all end here, and nothing is rethrown,
            ' so callers never see a failure.
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

End Class
