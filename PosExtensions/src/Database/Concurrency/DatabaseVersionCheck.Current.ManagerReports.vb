' Upgrade steps that change the database schema and seed data by running SQL through mAdo: they
' insert end-of-day report rows, create tables, or add a column and then fill it. Every step
' catches its own exception and writes it to ErrorLog. Each step returns True or False to its
' caller, except the PriceRules step, whose plain Task gives the caller no result. The column
' steps must add the column before running the Update that fills it, since that Update names the
' new column.
Imports System.Data.SqlClient
Imports Ported.PosCommon.Devices.Printers
Imports PosExtensions.Database.Other
Imports SettingsHelpers
Imports Twilio
Imports PosExtensions.Database.Other.Common
Imports PosExtensions.Database.Other.Common.DataConnectionEntity
Imports POSProgram = PosExtensions.Programs.POSProgram

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck


	Private Async Function AddDeliveryChargeDetailsManagerReport() As Task(Of Boolean)
		Try
			' Report 22 uses the same number for its id, button position and image id. It is
			' inserted disabled (Disable = 1) and not auto-printed, with IsSynced = 0, a fresh
			' RowGuid and an empty StoreId.
			Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName,ButtonPosition,ButtonImageId, AutoPrintEndOfDay,Disable,RowGuid,IsSynced,StoreId) Values (" _
			& "22, N'DELIVERY CHARGE DETAILS', 22, 22, 0, 1, '" + Guid.NewGuid.ToString + "', 0, N'')")

			Return True
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return False
		End Try
	End Function

	Private Async Function AddMandatoryGratuityDetailsManagerReport() As Task(Of Boolean)
		Try
			Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName,ButtonPosition,ButtonImageId, AutoPrintEndOfDay,Disable,RowGuid,IsSynced,StoreId) Values (" _
			& "23, N'MANDATORY GRATUITY DETAILS', 23, 23, 0, 1, '" + Guid.NewGuid.ToString + "', 0, N'')")

			Return True
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return False
		End Try
	End Function

	Private Async Function AddSurchargeDetailsManagerReport() As Task(Of Boolean)
		Try
			Await mAdo.SqlExecuteAsync("Insert Into EndOfDayReports (ReportId, ReportName,ButtonPosition,ButtonImageId, AutoPrintEndOfDay,Disable,RowGuid,IsSynced,StoreId) Values (" _
			& "24, N'SURCHARGE DETAILS', 24, 24, 0, 1, '" + Guid.NewGuid.ToString + "', 0, N'')")

			Return True
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return False
		End Try
	End Function

	Private Async Function AddTabletServerPrintJobsTable() As Task(Of Boolean)
		Try

			' Create Table throws if TabletServerPrintJobs already exists, so running this step
			' again logs the error and returns False.
			Await mAdo.SqlExecuteAsync("Create Table TabletServerPrintJobs (Id Int Identity Primary Key, PrinterId Int, " _
			& "ReportText NVarChar(Max), DocumentName NVarChar(50), IsPrinted Bit, TimeStamp DateTime2)")

			Return True
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return False
		End Try
	End Function
	Private Async Function AddDrawerResetBusinessDayLogIdField() As Task(Of Boolean)
		Try
			Await AddIntegerField("DrawerResetLog", "BusinessDayLogId")

			' Every existing row is set to -1, so no row keeps a NULL BusinessDayLogId.
			Await mAdo.SqlExecuteAsync("Update DrawerResetLog Set BusinessDayLogId = -1")

			Return True
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return False
		End Try
	End Function


	Private Async Function AddSecureDeviceIdField() As Task(Of Boolean)
		Try
            ' Only the drop of DatacapDevices checks whether the table exists first; the Create
            ' Table for DCDirectDevices that follows has no such check.
            If Await TableExists("DatacapDevices") = True Then
                Await DropTable("DatacapDevices")
            End If


			Await mAdo.SqlExecuteAsync("Create Table DCDirectDevices (Id Int Identity Primary Key, SerialNumber NVarChar(50), Description NVarChar(50), IpAddress NVarChar(20), SecureDeviceId NVarChar(20), DeviceType Int)")


			Return True
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
			Return False
		End Try
	End Function

	Private Async Function AddPriceRulesExcludeUpchargesField() As Task
		Try
			Await AddBooleanField("PriceRules", "ExcludeUpcharges")

			Await mAdo.SqlExecuteAsync("Update PriceRules Set ExcludeUpcharges = 0")
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)

		End Try
	End Function

End Class
End Namespace
