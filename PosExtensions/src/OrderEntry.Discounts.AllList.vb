' Loads discounts from the database and prepares them for display. DiscountsAllList fetches
' enabled, non-one-time discounts, builds their description text, turns start and end times into
' time-of-day spans and sets StoreId by call-center mode. GetDiscount fetches one discount by id.
' Both open a new context per call, log any exception and return Nothing instead of throwing.
Imports System.Data.Entity
Imports Twilio.TwiML.Voice
Imports System.Data.SqlClient
Imports System.Data
Imports PosExtensions.Resources
Imports CommunityToolkit.Mvvm.Input
Imports SettingsHelpers

Partial Public Class OrderEntry

	Public Shared Async Function DiscountsAllList(Optional orderAlphabetically As Boolean = False) As Task(Of IEnumerable(Of Discount))
		Try
			Dim discounts As List(Of Discount)
			Using db As New AppDBContext
				' Button position decides order, with name breaking ties between discounts in the
				' same position.
				discounts = Await db.Discounts.Where(Function(x) x.Disable.Value = False AndAlso x.OneTime = False).OrderBy(Function(x) x.ButtonPosition).ThenBy(Function(x) x.DiscountName).ToListAsync()
			End Using

			For Each row In discounts
				' Calculation 0 is a fixed amount; any other value reads as a percentage, so
				' Amount 15 gives "15 PERCENT OFF".
				row.DiscountCalculationAmountDescription = If(row.Calculation = 0, "FIXED " & FormatCurrency(row.Amount), FormatNumber(row.Amount, 0) & " PERCENT OFF")
				' When start and end show the same short time, such as both missing, only the
				' expiry date is shown; EndDate must have a value.
				row.DiscountExpiresDescription = If(row.StartTime.GetValueOrDefault().ToShortTimeString = row.EndTime.GetValueOrDefault().ToShortTimeString, "EXPIRES " & row.EndDate.Value.ToShortDateString, Format(row.StartTime, "h:mm tt") & " - " & Format(row.EndTime, "h:mm tt") & " EXPIRES " & row.EndDate.Value.ToShortDateString)
				' A missing time falls back to midnight, and the span keeps hours, minutes and
				' seconds, so 2:30:15 PM gives 14:30:15.
				Dim startTime = Common.DbHelpers.DateOrDefault(row.StartTime, CDate(System.DateTime.MinValue.ToShortTimeString))
				row.TimeSpanOn = New TimeSpan(Hour(startTime), Minute(startTime), Second(startTime))
				row.StartTime = CDate(startTime.ToShortTimeString)
				Dim endTime = Common.DbHelpers.DateOrDefault(row.EndTime, CDate(System.DateTime.MinValue.ToShortTimeString))
				row.TimeSpanOff = New TimeSpan(Hour(endTime), Minute(endTime), Second(endTime))
				row.EndTime = CDate(endTime.ToShortTimeString)
				' Outside call-center mode StoreId is set to 0 for every row.
				If StartupParameters.IsCallCenter Then
					row.StoreId = Common.DbHelpers.StringOrDefault(row.StoreId, String.Empty)
				Else
					row.StoreId = 0
				End If
			Next

			Return discounts

		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex, "DiscountsAllList", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\OrderEntry\OrderEntry.Discounts.vb", 230)
			' On failure callers get Nothing, not an empty list.
			Return Nothing
		End Try
	End Function

	Public Shared Async Function GetDiscount(DiscountId As Integer) As Task(Of Discount)
		Try
			Dim ld As Discount
			Using db As New AppDBContext
				' Nothing is returned when no discount has this id.
				ld = Await db.Discounts.Where(Function(x) x.DiscountId = DiscountId).FirstOrDefaultAsync()
			End Using
			Return ld
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex, "GetDiscount", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\OrderEntry\OrderEntry.Discounts.vb", 243)
			Return Nothing
		End Try
	End Function

End Class
