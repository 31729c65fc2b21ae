' Plain models for a taxes-and-fees listing. GetTaxesAndFeesResponse wraps a success flag, a total
' and a list of Datum entries, each describing one tax or fee with its amounts and applicability.
Imports Newtonsoft.Json
Imports System.Text.Json.Serialization

Public Class GetTaxesAndFeesResponse
    Public Property success As Boolean
    Public Property data As List(Of Datum)
    Public Property total As Integer
End Class

Public Class AmountRateBased
    Public Property rate As Object
    Public Property percentage As Integer
End Class

Public Class Datum
    Public Property type As String
    Public Property feeID As String
    Public Property name As String
    Public Property code As String
    Public Property amount As String
    Public Property amountAdult As Object
    Public Property amountChild As Object
    Public Property amountRateBased As List(Of AmountRateBased)
    Public Property amountType As String
    Public Property availableFor As List(Of String)
    Public Property inclusiveOrExclusive As String
    Public Property isDeleted As Boolean
    ''' <summary>
    ''' Nullable, so an absent tax ID stays Nothing rather than becoming 0.
    ''' </summary>
    Public Property taxID As Integer?
    Public Property feesCharged As List(Of Integer)
End Class
