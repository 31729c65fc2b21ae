' Wraps the settle endpoints of a remote service: listing transaction types, saving a transaction,
' and saving or updating a payment method. Each method builds a URL from BaseAddress, sends the
' request through the shared HttpClient, and streams the JSON reply into the shared serializer.
' Any exception, including a non-success status, is logged and replaced with a fallback value
' rather than rethrown, so callers learn of failure only through that value.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PosExtensions
Imports PosExtensions.Utilities
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function TransactionTypes(
        includeDisabled As Boolean,
        sortAlphabetically As Boolean,
        customPaymentTypesOnly As Boolean
    ) As Task(Of IEnumerable(Of TransactionType))

        Try

            Dim queryString, methodUri As String

            ' VB turns each Boolean into "True" or "False", so the flags True, False, False give
            ' "includeDisabled=True&sortAlphabetically=False&customPaymentTypesOnly=False".
            queryString = "includeDisabled=" & includeDisabled
            queryString += "&sortAlphabetically=" & sortAlphabetically
            queryString += "&customPaymentTypesOnly=" & customPaymentTypesOnly

            ' BaseAddress is joined without a separator, so it must end with a slash for "settle/"
            ' to form a valid path.
            methodUri = $"{ BaseAddress }settle/transactiontypes?{ queryString }"

            Dim result As HttpResponseMessage = Await HttpClient.GetAsync(methodUri)

            ' Throws on a non-2xx status, which sends control to the Catch and its fallback.
            result.EnsureSuccessStatusCode()

            ' The three readers are disposed in reverse order once Deserialize returns, after the
            ' body has been read.
            Using stream As Stream = Await result.Content.ReadAsStreamAsync(),
               sr = New StreamReader(stream),
               reader = New JsonTextReader(sr)

                Return serializer.Deserialize(Of IEnumerable(Of TransactionType))(reader)

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list on failure looks the same as a server reply with no matching types.
            Return New List(Of TransactionType)
        End Try

    End Function

    Public Async Function SaveTransaction(
        transactionTypeId As Integer,
        txAmount As Double,
        txAmountTendered As Double,
        checkNumber As Integer,
        gratuityAmount As Double,
        currentOrder As Ticket,
        currentUserCashDrawerId As Integer,
        autoSettleFractionalBalance As Boolean,
        autoSettleOrdersWithNoTransactions As Boolean,
        extAuthCode As Integer,
        cashDiscount As Double,
        creditCardFees As Double
    ) As Task(Of TransactionStatus)

        Try

            ' PosStationId comes from MiscUtilities.GetPosStationId rather than from the caller;
            ' every other field is copied from the arguments.
            Dim saveTransactionDTOvar As New SaveTransactionDTO() With {
                .transactionTypeId = transactionTypeId,
                .txAmount = txAmount,
                .txAmountTendered = txAmountTendered,
                .checkNumber = checkNumber,
                .gratuityAmount = gratuityAmount,
                .currentOrder = currentOrder,
                .currentUserCashDrawerId = currentUserCashDrawerId,
                .autoSettleFractionalBalance = autoSettleFractionalBalance,
                .autoSettleOrdersWithNoTransactions = autoSettleOrdersWithNoTransactions,
                .extAuthCode = extAuthCode,
                .PosStationId = MiscUtilities.GetPosStationId(),
                .CashDiscount = cashDiscount,
                .CreditCardFees = creditCardFees
            }

            Dim json As String = JsonConvert.SerializeObject(saveTransactionDTOvar)
            ' The body is sent as UTF-8 JSON whose property names follow the serialized DTO.
            Dim stringContent As New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            Dim methodUri As String = $"{ BaseAddress }settle/savetransaction"

            Dim result As HttpResponseMessage = Await HttpClient.PostAsync(methodUri, stringContent)

            result.EnsureSuccessStatusCode()

            Using stream As Stream = Await result.Content.ReadAsStreamAsync(),
               sr = New StreamReader(stream),
               reader = New JsonTextReader(sr)

                Return serializer.Deserialize(Of TransactionStatus)(reader)

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A TransactionId of 0 with IsSettled False is the only failure signal a caller gets.
            Return New TransactionStatus With {
                .TransactionId = 0,
                .IsSettled = False
            }
        End Try

    End Function

    Public Async Function SavePaymentMethod(transactionType As TransactionType) As Task(Of Integer)

        Try

            Dim json As String = JsonConvert.SerializeObject(transactionType)
            Dim stringContent As New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            ' The route segment after "settle/" is whatever GetAsyncMethodName yields here.
            Dim methodUri As String = $"{ BaseAddress }settle/{GetAsyncMethodName}"

            Dim result As HttpResponseMessage = Await HttpClient.PostAsync(methodUri, stringContent)

            result.EnsureSuccessStatusCode()

            Using stream As Stream = Await result.Content.ReadAsStreamAsync(),
               sr = New StreamReader(stream),
               reader = New JsonTextReader(sr)

                ' The reply body is read as a bare JSON integer.
                Return serializer.Deserialize(Of Integer)(reader)

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A 0 from a failed call cannot be told apart from a server reply of 0.
            Return 0
        End Try

    End Function

    Public Async Function UpdatePaymentMethod(transactionType As TransactionType) As Task(Of Boolean)

        Try

            Dim json As String = JsonConvert.SerializeObject(transactionType)
            Dim stringContent As New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            ' The URL is built the same way as in SavePaymentMethod, with the segment from
            ' GetAsyncMethodName.
            Dim methodUri As String = $"{ BaseAddress }settle/{GetAsyncMethodName}"

            Dim result As HttpResponseMessage = Await HttpClient.PostAsync(methodUri, stringContent)

            result.EnsureSuccessStatusCode()

            Using stream As Stream = Await result.Content.ReadAsStreamAsync(),
               sr = New StreamReader(stream),
               reader = New JsonTextReader(sr)

                Return serializer.Deserialize(Of Boolean)(reader)

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a server reply of false and any exception during the call.
            Return False
        End Try

    End Function

End Class
