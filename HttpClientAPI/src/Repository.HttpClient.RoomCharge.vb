' Records a room charge with the remote service by packing every argument into the query string of
' a GET request and reading back an id as a JSON integer. The POS station id is added from
' GetPosStationId rather than passed in, and any exception is logged and reported as 0.
Imports LormeTia
Imports Newtonsoft.Json
Imports PosExtensions
Imports SettingsHelpers
Imports System.IO

Partial Public Class Repository
    Public Async Function InsertCloudbedsRoomCharge(orderId As Integer,
                                                roomNumber As String,
                                                folio As String,
                                                folioNumber As Integer,
                                                amount As Double,
                                                gratuityAmount As Double,
                                                pmsResponse As String,
                                                pmsSent As String,
                                                userId As Integer
                                                ) As Task(Of Integer)
        ' New Integer starts at 0; it is replaced only when the reply deserializes.
        Dim roomChargeId As New Integer
        Try
            Dim querystring As String = "orderId=" & orderId
            ' String arguments are coalesced to empty and percent-encoded, so a room number of "12
            ' B" goes out as roomNumber=12%20B and a Nothing folio as folio= with no value.
            querystring &= "&roomNumber=" & Uri.EscapeDataString(If(roomNumber, String.Empty))
            querystring &= "&folio=" & Uri.EscapeDataString(If(folio, String.Empty))
            querystring &= "&folioNumber=" & folioNumber
            ' Doubles are formatted with the invariant culture, so 12.5 is sent as 12.5 under any
            ' culture.
            querystring &= "&amount=" & amount.ToString(System.Globalization.CultureInfo.InvariantCulture)
            querystring &= "&gratuityAmount=" & gratuityAmount.ToString(System.Globalization.CultureInfo.InvariantCulture)
            querystring &= "&pmsResponse=" & Uri.EscapeDataString(If(pmsResponse, String.Empty))
            querystring &= "&pmsSent=" & Uri.EscapeDataString(If(pmsSent, String.Empty))
            querystring &= "&userId=" & userId
            ' The station id is looked up on each call instead of being a parameter.
            querystring &= "&posStationId=" & PosExtensions.Utilities.MiscUtilities.GetPosStationId()
            Dim response = Await HttpClient.GetAsync(BaseAddress & "roomcharge/InsertCloudbedsRoomCharge?" & querystring)
            response.EnsureSuccessStatusCode()
            Using sr As Stream = Await response.Content.ReadAsStreamAsync(),
                sw As StreamReader = New StreamReader(sr),
                jtr As JsonTextReader = New JsonTextReader(sw)
                roomChargeId = serializer.Deserialize(Of Int32)(jtr)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing becomes 0 here, so a 0 result covers both a failed request and a server
            ' reply of 0.
            Return Nothing
        End Try
        Return roomChargeId
    End Function

End Class
