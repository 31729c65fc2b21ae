' Sends loyalty-card requests as GET calls to the "loyaltycards/" endpoints, using the class's
' shared HttpClient, BaseAddress and serializer. Each method builds a query string and checks for
' a success status. It then streams the JSON body into the return type. Any exception, including a
' non-success status, is logged and becomes a default result instead of being thrown.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

    'LoyaltyCardsController
    Public Async Function SaveLoyaltyCardTransaction(cardTrack As String, orderId As Integer, cashierId As Integer, saleAmount As Double, posStationId As Integer) As Task(Of Boolean)
        ' Stays False unless the response body deserializes to true.
        Dim retVal As Boolean
        Try
            ' A Nothing card track is sent as an empty value, and escaping keeps characters such
            ' as & or = from splitting the query.
            Dim httpParams As String = "cardTrack=" & System.Uri.EscapeDataString(If(cardTrack, String.Empty))
            httpParams += "&orderId=" & orderId
            httpParams += "&cashierId=" & cashierId
            ' Invariant culture keeps the dot separator, so 12.5 goes out as "12.5" rather than
            ' "12,5" on comma-decimal machines.
            httpParams += "&saleAmount=" & saleAmount.ToString(System.Globalization.CultureInfo.InvariantCulture)
            httpParams += "&posStationId=" & posStationId


            ' NameOf makes the method name the path segment, giving
            ' "loyaltycards/SaveLoyaltyCardTransaction?cardTrack=...".
            Dim response = Await HttpClient.GetAsync(BaseAddress & "loyaltycards/" & NameOf(SaveLoyaltyCardTransaction) & "?" & httpParams)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        retVal = serializer.Deserialize(Of Boolean)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(SaveLoyaltyCardTransaction), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.LoyaltyCards.vb", 57)
            Return False
        End Try
        Return retVal
    End Function
    Public Async Function LoyaltyCardReceiptInfo(loyaltyCardId As Integer) As Task(Of LoyaltyCardReceiptInfo)
        Dim retVal As LoyaltyCardReceiptInfo
        Try
            Dim httpParams As String = "loyaltyCardId=" & loyaltyCardId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "loyaltycards/" & GetAsyncMethodName(NameOf(LoyaltyCardReceiptInfo)) & "?" & httpParams)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader = New System.IO.StreamReader(stream)
                    Using jsonReader = New JsonTextReader(reader)
                        retVal = serializer.Deserialize(Of LoyaltyCardReceiptInfo)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, NameOf(LoyaltyCardReceiptInfo), "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.LoyaltyCards.vb", 77)
            ' On failure callers get a new empty object rather than Nothing.
            Return New LoyaltyCardReceiptInfo
        End Try
        Return retVal
    End Function
End Class
