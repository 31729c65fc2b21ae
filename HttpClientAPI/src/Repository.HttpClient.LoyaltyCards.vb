' Queries the loyalty-card endpoint for a card's status. The method, bonus amount, card id and VAT
' flag go in the query string, and the JSON reply is deserialized into a LoyaltyCard.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks
Imports LormeTia
Imports LormeTia.Enums

Imports SettingsHelpers

Partial Public Class Repository

   Public Async Function LoyaltyCardStatus(
                     loyaltyCardMethod As eLoyaltyCardMethod,
                     loyaltyCardAmountBonus As Double,
                     loyaltyCardId As Integer,
                     vatTax As Boolean) As Task(Of LoyaltyCard)
      Try
         ' Concatenation sends the enum's numeric value, the Double in the invariant format
         ' (2.5 as "2.5"), and the Boolean as True or False.
         Dim urlParams = "loyaltyCardMethod=" & loyaltyCardMethod
         urlParams += "&loyaltyCardAmountBonus=" & loyaltyCardAmountBonus.ToString(System.Globalization.CultureInfo.InvariantCulture)
         urlParams += "&loyaltyCardId=" & loyaltyCardId
         urlParams += "&vatTax=" & vatTax

         ' For method value 2, bonus 2.5, id 7 and vatTax True, the request ends in
         ' LoyaltyCardStatus?loyaltyCardMethod=2&loyaltyCardAmountBonus=2.5&loyaltyCardId=7&vatTax=True,
         ' with no URL-encoding applied.
         Dim response = Await HttpClient.GetAsync(BaseAddress + "loyaltycards/LoyaltyCardStatus?" & urlParams)
         response.EnsureSuccessStatusCode()

         Using stream = Await response.Content.ReadAsStreamAsync()
            Using reader = New StreamReader(stream)
               Using jsonReader = New JsonTextReader(reader)
                  Return serializer.Deserialize(Of LoyaltyCard)(jsonReader)
               End Using
            End Using
         End Using

      Catch ex As Exception
         ErrorLog.WriteErrorLog(ex)
         ' Unlike the login calls, this returns Nothing on failure, so callers must check for it
         ' before using the card.
         Return Nothing
      End Try
   End Function

End Class
