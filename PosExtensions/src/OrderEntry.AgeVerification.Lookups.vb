' Reads age-verification data for order entry: the list of verification methods, one method by id,
' and the latest verification log entry for a ticket. Each function opens its own connection from
' the shared connection string and maps columns through the OrDefault helpers. On any exception it
' writes to the error log and returns Nothing. GetAgeVerificationInfo calls
' GetAgeVerificationMethod to replace the bare method id with the full method record.
Imports LormeTia
Imports LormeTia.Enums
Imports SettingsHelpers
Imports PosExtensions.Common

Partial Public Class OrderEntry

	''' <summary>
	''' Returns every row of AgeVerificationMethods in whatever order the server gives, since the
	''' query has no Order By.
	''' </summary>
	Public Shared Async Function AgeVerificationMethods() As Task(Of IEnumerable(Of AgeVerificationMethod))
		Try
			Dim strSql As String = String.Empty
			Dim returnThis As New List(Of AgeVerificationMethod)
			strSql = "Select * From AgeVerificationMethods"
			Dim SqlConnection1 As SqlClient.SqlConnection
			SqlConnection1 = New SqlClient.SqlConnection(ConnectionString.ConnString)
			Using SqlConnection1
				SqlConnection1.Open()
				Dim cmd As SqlClient.SqlCommand
				cmd = New SqlClient.SqlCommand(strSql, SqlConnection1)
				Dim reader As SqlClient.SqlDataReader
				reader = Await cmd.ExecuteReaderAsync()
				While Await reader.ReadAsync()
					Dim AgeVerificationMethod As New AgeVerificationMethod
					With AgeVerificationMethod
						.AgeVerificationMethodId = IntOrDefault(reader.Item("AgeVerificationMethodId"))
						' Both translation lookups are awaited for every row, even when the column
						' holds a value, because the arguments are evaluated before
						' StringOrDefault runs.
						.AgeVerificationMethod1 = StringOrDefault(reader.Item("AgeVerificationMethod"), Await _translations.TranStr(eScreenID.NoScreen, "ERROR"))
						.ButtonPosition = IntOrDefault(reader.Item("ButtonPosition"))
						.KeyboardPrompt = StringOrDefault(reader.Item("KeyboardPrompt"), Await _translations.TranStr(eScreenID.NoScreen, "ERROR"))
						.ShowKeyboard = BoolOrDefault(reader.Item("ShowKeyboard"))
					End With
					returnThis.Add(AgeVerificationMethod)
				End While
				cmd.Dispose()
				reader.Close()
				SqlConnection1.Close()
				SqlConnection1.Dispose()
			End Using
			Return returnThis
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
		End Try
		' Reached only after a logged exception, so callers get Nothing rather than an empty list.
		Return Nothing
	End Function

	''' <summary>
	''' The orderId argument is matched against the TicketId column.
	''' </summary>
	Public Shared Async Function GetAgeVerificationInfo(orderId As Integer) As Task(Of AgeVerificationLog)

		Try
			Dim strSql As String = String.Empty
			Dim reader As SqlClient.SqlDataReader
			Dim alog As New AgeVerificationLog
			strSql = "Select Top 1 AgeVerificationMethodId, Birthdate, Description From AgeVerificationLog "
			strSql &= "Where TicketId = @TicketId"
			' Top 1 with a descending AgeVerificationLogId picks the newest log entry for the
			' ticket, so the loop below runs at most once.
			strSql &= " Order By AgeVerificationLogId Desc"
			Dim SqlConnection1 As SqlClient.SqlConnection
			SqlConnection1 = New SqlClient.SqlConnection(ConnectionString.ConnString)
			Using SqlConnection1
				SqlConnection1.Open()
				Dim cmd As SqlClient.SqlCommand
				cmd = New SqlClient.SqlCommand(CleanSql(strSql), SqlConnection1)
				cmd.Parameters.AddWithValue("@TicketId", orderId)
				reader = Await cmd.ExecuteReaderAsync()
				' When the ticket has no log row, the new AgeVerificationLog is returned with its
				' default values rather than Nothing.
				While Await reader.ReadAsync()
					With alog
						.AgeVerificationMethod.AgeVerificationMethodId = IntOrDefault(reader.Item("AgeVerificationMethodId"))
						' A null Birthdate falls back to the current time before GetAgeVerified
						' evaluates it.
						.Birthdate = DateOrDefault(reader.Item("Birthdate"), Now)
						.Description = StringOrDefault(reader.Item("Description"), String.Empty)
						.AgeVerified = GetAgeVerified(.Birthdate)
						' A positive id triggers a second query on a separate connection while
						' this reader is still open.
						If .AgeVerificationMethod.AgeVerificationMethodId > 0 Then
							.AgeVerificationMethod = Await GetAgeVerificationMethod(CInt(reader.Item("AgeVerificationMethodId")))
						End If
					End With
				End While
				reader.Close()
				cmd.Dispose()
				SqlConnection1.Close()
				SqlConnection1.Dispose()
			End Using
			Return alog
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' With no matching row, a fresh AgeVerificationMethod with default values is returned. Missing
	''' strings use StringOrDefault's own default here rather than the translated "ERROR" text.
	''' </summary>
	Public Shared Async Function GetAgeVerificationMethod(AgeVerificationMethodId As Integer) As Task(Of AgeVerificationMethod)
		Try
			Dim strSql As String = String.Empty
			Dim reader As SqlClient.SqlDataReader
			Dim ageMeth As New AgeVerificationMethod
			strSql = "Select * From AgeVerificationMethods Where AgeVerificationMethodId = @AgeVerificationMethodId"
			Dim SqlConnection1 As SqlClient.SqlConnection
			SqlConnection1 = New SqlClient.SqlConnection(ConnectionString.ConnString)
			Using SqlConnection1
				SqlConnection1.Open()
				Dim cmd As SqlClient.SqlCommand
				cmd = New SqlClient.SqlCommand(CleanSql(strSql), SqlConnection1)
				cmd.Parameters.AddWithValue("@AgeVerificationMethodId", AgeVerificationMethodId)
				reader = Await cmd.ExecuteReaderAsync()
				While Await reader.ReadAsync()
					With ageMeth
						.AgeVerificationMethodId = IntOrDefault(reader.Item("AgeVerificationMethodId"))
						.AgeVerificationMethod1 = StringOrDefault(reader.Item("AgeVerificationMethod"))
						.ButtonPosition = IntOrDefault(reader.Item("ButtonPosition"))
						.ShowKeyboard = BoolOrDefault(reader.Item("ShowKeyboard"))
						.KeyboardPrompt = StringOrDefault(reader.Item("KeyboardPrompt"))
					End With
				End While
				reader.Close()
				cmd.Dispose()
				SqlConnection1.Close()
				SqlConnection1.Dispose()
			End Using
			Return ageMeth
		Catch ex As Exception
			ErrorLog.WriteErrorLog(ex)
		End Try
		Return Nothing
	End Function
End Class
