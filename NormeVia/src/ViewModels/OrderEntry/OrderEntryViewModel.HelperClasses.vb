' Holds plain property classes for order entry. The partial OrderEntryViewModel declared here adds
' no members.
Imports LormeTia
Imports LormeTia.Enum
Imports NormeVia.ViewModels.Base
Imports NormeVia.ViewModels.TicketList
Imports Newtonsoft.Json
Imports System.Net.Http
Imports LormeTia.Ranking
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
    Partial Public Class OrderEntryViewModel : Inherits BaseViewModel

    End Class


    ''' <summary>
    ''' A new instance starts with an empty name, zero price, tax rate id 1 and a twelve-character
    ''' string of zeros for PrepPrinters.
    ''' </summary>
    Public Class MiscItem

        Public Property ItemName() As String = String.Empty
        Public Property Price() As Double = 0.0
        Public Property TaxRateId() As Integer = 1
        Public Property PrepPrinters() As String = "000000000000"

    End Class


    ''' <summary>
    ''' Both properties stay Nothing until they are set.
    ''' </summary>
    Public Class RewardsCardStatusRequest

        Public Property CardId() As String
        Public Property MerchantId() As String

    End Class

End Namespace
