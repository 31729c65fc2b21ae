' Handles database access for paid-out transactions and for the reason and recipient lists they
' are chosen from. Each method opens its own AppDBContext for one operation and disposes it, so
' calls share no state. Inserts go through entity tracking and read back the key the database
' assigned, while the two updates send SQL that sets only the position and name columns. Any
' exception is logged and becomes a sentinel (0 for inserts, Nothing for lists, False for
' updates), which callers must check.
Imports System.Data.Entity
Imports LormeTia
Imports Microsoft.VisualBasic

Public Class _payouts

	Public Shared Async Function AddPayout(cashPayout As PaidOutTransaction) As Task(Of Integer)

		Try

			Using posEntities As New LormeTia.AppDBContext
				' The stamp comes from the local clock and overrides any value the caller set.
				cashPayout.TimeDateStamp = Now
				posEntities.PaidOutTransactions.Add(cashPayout)
				Await posEntities.SaveChangesAsync()
				' SaveChangesAsync writes the generated key back onto the entity, so this is the
				' new row's id.
				Return cashPayout.PaidOutId
			End Using

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			Return 0
		End Try

	End Function

	Public Shared Async Function PayoutReasons(serverGratuityPayoutReasonId As Integer, driverGratuityPayoutReasonId As Integer, includeAll As Boolean) As Task(Of IEnumerable(Of PaidOutReason))

		Try

			Using posEntities As New LormeTia.AppDBContext
				' With includeAll every reason comes back sorted by its text; otherwise the two
				' gratuity ids are removed (passing 3 and 4 drops those rows) and the rest follow
				' button order.
				If includeAll Then
					Return Await posEntities.PaidOutReasons.OrderBy(Function(x) x.PaidOutReason1).ToListAsync
				Else
					Return Await posEntities.PaidOutReasons.Where(Function(x) x.PaidOutReasonId <> serverGratuityPayoutReasonId AndAlso x.PaidOutReasonId <> driverGratuityPayoutReasonId).OrderBy(Function(x) x.ButtonPosition).ToListAsync
				End If
			End Using

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			Return Nothing
		End Try

	End Function

	Public Shared Async Function PayoutRecipients() As Task(Of IEnumerable(Of PaidOutVendor))

		Try

			Using posEntities As New LormeTia.AppDBContext
				Return Await posEntities.PaidOutVendors.OrderBy(Function(x) x.ButtonPosition).ToListAsync
			End Using

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			Return Nothing
		End Try

	End Function

	Public Shared Async Function InsertPayoutReasonAndReturnId(payoutReason As PaidOutReason) As Task(Of Integer)

		Try

			Using posEntities As New LormeTia.AppDBContext
				posEntities.PaidOutReasons.Add(payoutReason)
				Await posEntities.SaveChangesAsync()
				Return payoutReason.PaidOutReasonId
			End Using

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			Return 0

		End Try

	End Function

	Public Shared Async Function InsertPayoutRecipientAndReturnId(payoutVendor As PaidOutVendor) As Task(Of Integer)

		Try

			Using posEntities As New LormeTia.AppDBContext
				posEntities.PaidOutVendors.Add(payoutVendor)
				Await posEntities.SaveChangesAsync()
				Return payoutVendor.PaidOutVendorId
			End Using

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			Return 0

		End Try

	End Function

	Public Shared Async Function UpdatePayoutReason(payoutReason As PaidOutReason) As Task(Of Boolean)

		Try
			Dim s As String = String.Empty

			s = "Update PaidOutReasons Set ButtonPosition = {0}, "
			s &= "PaidOutReason={1} "
			s &= "Where PaidOutReasonId = {2}"
			Using posEntities As New LormeTia.AppDBContext
				' The {0}–{2} placeholders are sent as SQL parameters; the affected row count is
				' ignored, so an id with no matching row still returns True.
				Await posEntities.Database.ExecuteSqlCommandAsync(s, payoutReason.ButtonPosition, payoutReason.PaidOutReason1, payoutReason.PaidOutReasonId)
			End Using

			Return True

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			Return False
		End Try

	End Function

	Public Shared Async Function UpdatePayoutRecipient(payoutVendor As PaidOutVendor) As Task(Of Boolean)

		Try
			Dim s As String = String.Empty

			s = "Update PaidOutVendors Set ButtonPosition = {0}, "
			s &= "PaidOutVendor={1} "
			s &= "Where PaidOutVendorId = {2}"
			Using posEntities As New LormeTia.AppDBContext
				' Same parameter handling as UpdatePayoutReason, so a missing recipient id also
				' reports True.
				Await posEntities.Database.ExecuteSqlCommandAsync(s, payoutVendor.ButtonPosition, payoutVendor.PaidOutVendor1, payoutVendor.PaidOutVendorId)
			End Using

			Return True

		Catch ex As Exception
			SettingsHelpers.ErrorLog.WriteErrorLog(ex)
			Return False
		End Try

	End Function

End Class
