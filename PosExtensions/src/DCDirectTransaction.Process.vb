' Sends a built request to a payment device over HTTP and parses its reply, and hands out
' ten-digit sequence numbers kept in a database table. ProcessDCDirectTransaction posts the XML
' and passes both the request and the reply text to ParseResponse. GetSequenceNumber reads the
' last stored number, adds one and stores the new value, so the next call continues from it. Both
' methods log failures rather than throwing.
Imports SettingsHelpers
Imports System.Net.Http
Imports LormeTia

Partial Public Class DCDirectTransaction


#Region "ProcessDCDirectTransaction"

    ''' <summary>
    ''' Returns the parsed response, or Nothing when the request fails, the device answers with a
    ''' non-success status, or parsing fails; EnsureSuccessStatusCode turns a bad status into an
    ''' exception that lands in the Catch.
    ''' </summary>
    Public Shared Async Function ProcessDCDirectTransaction(ByVal request As String, ByVal device As DCDirectDevice) As Task(Of LormeTia.DatacapResponse)

        Try

            Dim result As LormeTia.DatacapResponse = Nothing

            Dim handler = New System.Net.Http.HttpClientHandler
            handler.UseProxy = False

            Using httpClient As New HttpClient(handler)

                ' Device type 0 is addressed on port 8080 and every other type on port 80. The
                ' 90-second timeout bounds how long the await waits for a reply before HttpClient
                ' cancels it and the Catch returns Nothing.
                httpClient.BaseAddress = New Uri("http://" & device.IpAddress & ":" & If(device.DeviceType = 0, 8080, 80).ToString())
                httpClient.Timeout = New TimeSpan(0, 0, 90)
                httpClient.DefaultRequestHeaders.Accept.Add(New Headers.MediaTypeWithQualityHeaderValue("text/xml"))

                Dim requestContent As HttpContent = New StringContent(request, System.Text.Encoding.UTF8, "text/xml")


                ' The relative path is combined with BaseAddress, so the POST goes to
                ' ProcessEMVTransaction/ on the device's host and port.
                Dim response As HttpResponseMessage = Await httpClient.PostAsync("ProcessEMVTransaction/", requestContent)

                response.EnsureSuccessStatusCode()
                Using stream As System.IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using reader As New System.IO.StreamReader(stream)
                        result = DCDirectTransaction.ParseResponse(request, reader.ReadToEnd)
                    End Using
                End Using
            End Using
            Return result

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

#End Region

#Region "GetSequenceNumber"
    ''' <summary>
    ''' Finds the highest stored Sequence and seeds the table with a 0 row when it is empty. It then
    ''' adds one, inserts the new value and returns it padded to ten digits. Example: a last
    ''' Sequence of 41 stores 42 and returns "0000000042". If anything fails, the error is logged
    ''' and the literal default is returned instead of a stored number.
    ''' </summary>
    Public Shared Async Function GetSequenceNumber() As Task(Of String)
        Dim sequenceNo As String = "0010010000"
        Dim cn As SqlClient.SqlConnection
        Dim dr As SqlClient.SqlDataReader
        Dim cmd As SqlClient.SqlCommand
        Dim sqlInsert As String
        Dim sqlSelect As String

        Dim lastSequence As String
        Dim lastDate As String

        Dim lastSequenceNumber As Integer = 0
        Const maxSequenceNumber As Long = 9999999999

        sqlInsert = "Insert Into creditcardSequenceNumber (Sequence,SequenceDate) Values  (0,GetDate())"
        sqlSelect = "Select Top 1 Sequence,SequenceDate From creditcardSequenceNumber Order By Sequence Desc"
        Try
            cn = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            Using cn
                Await cn.OpenAsync()
                cmd = New SqlClient.SqlCommand(sqlSelect, cn)
                dr = Await cmd.ExecuteReaderAsync()
                If Not dr.HasRows Then
                    cmd = New SqlClient.SqlCommand(sqlInsert, cn)
                    Await cmd.ExecuteNonQueryAsync()
                    cmd = New SqlClient.SqlCommand(sqlSelect, cn)
                    dr = Await cmd.ExecuteReaderAsync()
                End If
                If dr.HasRows Then
                    dr.Read()
                    lastSequence = dr("Sequence")
                    lastDate = dr("SequenceDate")

                    If IsNumeric(lastSequence) Then
                        lastSequenceNumber = CInt(lastSequence)
                    End If
                Else
                    lastSequenceNumber = 1
                End If
                dr.Close()

                'Increment the sequence number
                lastSequenceNumber += 1
                If lastSequenceNumber > maxSequenceNumber Then
                    lastSequenceNumber = 1
                End If

                sqlInsert = "Insert Into creditcardSequenceNumber (Sequence,SequenceDate) Values  (" & lastSequenceNumber & ",GetDate())"
                cmd = New SqlClient.SqlCommand(sqlInsert, cn)
                Await cmd.ExecuteNonQueryAsync()
                sequenceNo = lastSequenceNumber.ToString("0000000000")
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
        Return sequenceNo
    End Function
#End Region

End Class
