' Loads discount, pricing and printer settings from the HTTP client into the repository's shared
' properties, logging any failure instead of throwing it. Each loader replaces its list or
' settings object in one assignment. GetDiscounts also builds display text for each discount,
' using translations in the default language: a negative amount or percentage, an optional
' per-order item limit and an expiry line. It also sets the daily on and off times as spans.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Partial Public Class Repository
    Implements INotifyPropertyChanged
    Implements IRepository

#Region " Properties / Fields "
#Region "Public"

#End Region

#Region "Private"
#End Region
#End Region

#Region "Data"
    Public Async Function GetEventPricing() As Task Implements IRepository.GetEventPricing
        Try
            ' If the fetch throws, the assignment never runs, so the previous EventPricing list
            ' stays in place.
            EventPricing = New List(Of EventPricing)(Await HttpClient.GetEventPricing)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function GetDiscounts() As Task Implements IRepository.GetDiscounts
        Try
            Discounts = New List(Of Discount)(Await HttpClient.GetDiscounts)
            For Each Discount As Discount In Discounts
                ' VatAmount starts as the raw amount, whichever calculation type the discount
                ' uses.
                Discount.VatAmount = CType(Discount.Amount, Double)
                ' Calculation 0 is shown as currency and any other value as a percentage; an
                ' amount of 5 gives "-" plus the formatted currency, or "-5.00% " with a trailing
                ' space.
                If (Discount.Calculation = 0) Then
                    Discount.DiscountCalculationAmountDescription = "-" & FormatCurrency(CType(Discount.Amount, Double))
                Else
                    Discount.DiscountCalculationAmountDescription = "-" & FormatNumber(Discount.Amount, 2) & "% "
                End If
                If (Discount.MenuItemAssignment) Then
                    Dim LIMIT As String = Await GetLocalTranslation("LIMIT", PosExtensions._translations.GetDefaultLanguageID())
                    ' The count goes through Integer and then implicitly to String, so a limit of
                    ' 3 reads as the LIMIT text, then "3", then the PER ORDER text.
                    Dim ItemsPerTicket As String = CType(Discount.ItemsPerTicket, Integer)

                    Dim PER_ORDER As String = Await GetLocalTranslation("PER ORDER", PosExtensions._translations.GetDefaultLanguageID())

                    Discount.DiscountItemsPerOrderDescription = LIMIT & " " & ItemsPerTicket & " " & PER_ORDER
                End If

                ' Equal start and end times, compared only in short-time format, show just the end
                ' date; otherwise a window such as "9:00 AM - 5:00 PM " comes before the expiry
                ' text.
                If (FormatDateTime(CType(Discount.StartTime, DateTime), DateFormat.ShortTime) = FormatDateTime(CType(Discount.EndTime, DateTime), DateFormat.ShortTime)) Then
                    Dim EXPIRES As String = Await GetLocalTranslation("EXPIRES", PosExtensions._translations.GetDefaultLanguageID())
                    Discount.DiscountExpiresDescription = EXPIRES & " " & FormatDateTime(CType(Discount.EndDate, DateTime), DateFormat.ShortDate)
                Else
                    Dim StartTime As String = Format(CType(Discount.StartTime, DateTime), "h:mm tt")
                    Dim EndTime As String = Format(CType(Discount.EndTime, DateTime), "h:mm tt")
                    Dim EXPIRES As String = Await GetLocalTranslation("EXPIRES", PosExtensions._translations.GetDefaultLanguageID())
                    Discount.DiscountExpiresDescription = StartTime & " - " & EndTime & " " & EXPIRES & " " & FormatDateTime(CType(Discount.EndDate, DateTime), DateFormat.ShortDate)
                End If
                ' If either time can't be read, both spans fall back to midnight and the error is
                ' logged, so the discount still gets spans.
                Try
                    Discount.TimeSpanOn = New TimeSpan(DateAndTime.Hour(Discount.StartTime), DateAndTime.Minute(Discount.StartTime), DateAndTime.Second(Discount.StartTime))
                    Discount.TimeSpanOff = New TimeSpan(DateAndTime.Hour(Discount.EndTime), DateAndTime.Minute(Discount.EndTime), DateAndTime.Second(Discount.EndTime))
                Catch ex As Exception
                    Discount.TimeSpanOn = New TimeSpan(0, 0, 0)
                    Discount.TimeSpanOff = New TimeSpan(0, 0, 0)
                    ErrorLog.WriteErrorLog(ex)
                End Try
            Next
        Catch ex As Exception
            ' An error in any discount stops the loop, leaving Discounts already replaced but with
            ' later entries lacking their descriptions.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function GetDiscountAssignments() As Task Implements IRepository.GetDiscountAssignments
        Try
            DiscountAssignments = New List(Of DiscountAssignment)(Await HttpClient.GetDiscountAssignments)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    Public Async Function GetPrepPrinterSettings() As Task Implements IRepository.GetPrepPrinterSettings
        Try
            PrepPrinterSettings = Await HttpClient.GetPrepPrinterSettings
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Private, unlike the other loaders, so it is not part of IRepository and can only be called
    ''' from within the class.
    ''' </summary>
    Private Async Function GetCreditCardSignatureSlipSettings() As Task
        Try
            CreditCardSignatureSlipSettings = Await HttpClient.GetCreditCardSignatureSlipSettings
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region
End Class
