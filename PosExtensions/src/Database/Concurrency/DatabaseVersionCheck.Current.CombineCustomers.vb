' Merges the old Customers table into CustomerDetails, then renames CustomerDetails to Customers
' so that only one customer table remains. Apostrophes in the old names are first replaced in
' place. UPDATE statements are then built while a reader is open and run only after the reader
' closes. CustomerAccounts rows are repointed through GetNewCustomerId. Obsolete indexes, foreign
' keys, columns and tables are dropped before the renames, and address columns are added or
' widened last. The copy needs both tables to exist, and the renames only work once the drops have
' freed the names.
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging
Imports PosExtensions.Common
Imports SettingsHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

	''' <summary>
	''' The returned Task completes normally even when a step fails, because every exception is
	''' caught inside.
	''' </summary>
	Private Async Function CombineCustomersTables() As Task
		Try
			Dim Query As String

			' Char(39) is the apostrophe and Char(96) the backtick, so O'Brien becomes O`Brien and
			' the names can later be quoted without further escaping.
			Query = "Update Customers Set LastName=Replace([LastName],Char(39),Char(96)), FirstName=Replace([FirstName],Char(39),Char(96))"
			Await mAdo.SqlExecuteAsync(Query)

			' These columns must exist before the per-row updates below write into them.
			Await AddNVarCharField("CustomerDetails", "LastName", 100)
			Await AddNVarCharField("CustomerDetails", "FirstName", 100)
			Await AddNVarCharField("CustomerDetails", "Email", 100)
			Await DatabaseHelpers.AddBitColumn("CustomerDetails", "SendOffers", False)
			Await DatabaseHelpers.AddBitColumn("CustomerDetails", "TaxExempt", False)
			Await AddNVarCharField("CustomerDetails", "LoyaltyCardId", 100)
			Await AddNVarCharField("CustomerDetails", "LoyaltyCardTrack", 100)
			Await AddNVarCharField("CustomerDetails", "UserDefinedField1", 100)
			Await AddNVarCharField("CustomerDetails", "UserDefinedField2", 100)
			Await AddNVarCharField("CustomerDetails", "UserDefinedField3", 100)
			Await AddNVarCharField("CustomerDetails", "UserName", 100)
			Await DatabaseHelpers.AddBitColumn("CustomerDetails", "IsBlocked", False)
			Await AddNVarCharField("CustomerDetails", "ReasonBlocked", 100)

			Query = "Select * From Customers"
			' Statements are collected here and executed only after this reader and its connection
			' are disposed.
			Dim UpdateList As New List(Of String)
			Using cn As New SqlClient.SqlConnection(ConnString(False))
				cn.Open()
				Using cmd As New SqlClient.SqlCommand(Query, cn)
					Dim dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
					Do While Await dr.ReadAsync

						Dim FirstName As String = StringOrDefault(dr("FirstName"), "")
						Dim LastName As String = StringOrDefault(dr("LastName"), "")
						' The user fields lose apostrophes entirely, while Email, ReasonBlocked
						' and LoyaltyCardTrack double them, which SQL reads as one literal
						' apostrophe.
						Dim UserDefinedField1 As String = StringOrDefault(dr("UserDefinedField1"), "").Replace("'", "")
						Dim UserDefinedField2 As String = StringOrDefault(dr("UserDefinedField2"), "").Replace("'", "")
						Dim UserDefinedField3 As String = StringOrDefault(dr("UserDefinedField3"), "").Replace("'", "")

						Query = "Update CustomerDetails Set "
						Query &= "LastName = '" & LastName & "', "
						Query &= "FirstName = '" & FirstName & "', "
						Query &= "Email = '" & StringOrDefault(dr("EmailAddress"), "").Replace("'", "''") & "', "
						' A null SendOffers falls back to True, while a null TaxExempt or
						' IsBlocked falls back to False.
						Query &= "SendOffers = " & BoolOrDefault(dr("SendOffers"), True) & ", "
						Query &= "TaxExempt = " & BoolOrDefault(dr("TaxExempt"), False) & ", "
						Query &= "UserDefinedField1 = '" & UserDefinedField1 & "', "
						Query &= "UserDefinedField2 = '" & UserDefinedField2 & "', "
						Query &= "UserDefinedField3 = '" & UserDefinedField3 & "', "
						Query &= "IsBlocked = " & BoolOrDefault(dr("IsBlocked"), False) & ", "
						Query &= "ReasonBlocked = '" & StringOrDefault(dr("ReasonBlocked"), "").Replace("'", "''") & "', "
						Query &= "LoyaltyCardTrack = '" & StringOrDefault(dr("LoyaltyCardTrack"), "").Replace("'", "''") & "' "
						' Rows are matched on the CustomerId column that CustomerDetails still has
						' at this point, and a null id becomes 0.
						Query &= "Where CustomerId = " & IntOrDefault(dr("CustomerId"), 0)
						UpdateList.Add(Query)
					Loop
					dr.Close()
				End Using
			End Using

			For Each Item In UpdateList
				Try
					' A failing statement is skipped so that one bad row does not stop the rest,
					' and its exception is discarded without logging.
					Await mAdo.SqlExecuteAsync(Item)
				Catch ex As Exception
					Continue For
				End Try
			Next

			'***************
			'** Main Table
			Query = "Select CustomerAccountId, CustomerId From CustomerAccounts"
			UpdateList = New List(Of String)
			Using cn As New SqlClient.SqlConnection(ConnString(False))
				cn.Open()
				Using cmd As New SqlClient.SqlCommand(Query, cn)
					Dim dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
					Do While Await dr.ReadAsync

						' GetNewCustomerId is awaited for each row while the reader is still open,
						' and its result replaces the account's CustomerId. A null old id is
						' passed as 0.
						Dim id As Integer = Await GetNewCustomerId(IntOrDefault(dr("CustomerId"), 0))

						Query = "Update CustomerAccounts Set CustomerId = " & id & " Where CustomerAccountId = " & IntOrDefault(dr("CustomerAccountId"), 0)
						UpdateList.Add(Query)
					Loop
					dr.Close()
				End Using
			End Using

			For Each Item In UpdateList
				Try
					' Each statement is broadcast as a ProgramConcurrencyMessage before it runs,
					' so any recipient sees it even if execution then fails.
					WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage() With {.Message = Item})
					Await mAdo.SqlExecuteAsync(Item)
				Catch ex As Exception
					Continue For
				End Try
			Next

			'*****************
			'** Drop columns
			Await DropIndex("CustomerDetails", "CustomerDetails$AddressPostalCode")
			' Indexes and foreign keys go first, because SQL Server refuses to drop a column that
			' an index or constraint still depends on.
			Await DropIndex("CustomerDetails", "CustomerDetails$CustomerAddressId")
			Await DropIndex("CustomerDetails", "CustomerDetails$CUSTOMERSCustomerAddresses")
			Await DropIndex("CustomerDetails", "CustomerDetails$DeliveryZoneId")
			Await DropIndex("CustomerDetails", "CustomerDetails$DeliveryZonesCustomerDetails")
			Await DropIndex("CustomerDetails", "CustomerDetails$NumberStreet")
			Await DropIndex("CustomerDetails", "CustomerDetails$PhAreaCode")

			Await DropForeignKey("CustomerDetails", "CustomerID")
			Await DropForeignKey("CustomerDetails", "DeliveryZoneId")

			' Dropping CustomerId frees that name for the rename of CustomerDetailsId below.
			Await DropColumn("CustomerDetails", "CustomerId")
			Await DropColumn("CustomerDetails", "PhoneAreaCode")
			Await DropColumn("CustomerDetails", "PhoneExtension")
			Await DropColumn("CustomerDetails", "TransactionTypeId")
			Await DropColumn("CustomerDetails", "DefaultLocation")
			Await DropColumn("CustomerDetails", "LocationName")
			Await DropColumn("CustomerDetails", "NonTaxable")

			' Customers must be gone before CustomerDetails can take its name.
			Await DropTable("CustomerBookings")
			Await DropTable("Customers")

			' The Tickets column gets the same rename so that its link column matches the new key
			' name.
			Query = "sp_rename 'CustomerDetails.CustomerDetailsId', 'CustomerId', 'COLUMN'"
			Await mAdo.SqlExecuteAsync(Query)

			Query = "sp_rename 'Tickets.CustomerDetailsId', 'CustomerId', 'COLUMN'"
			Await mAdo.SqlExecuteAsync(Query)

			Query = "sp_rename 'CustomerDetails', 'Customers'"
			Await mAdo.SqlExecuteAsync(Query)

			' From here on the statements target Customers, which is the name CustomerDetails has
			' after the rename.
			Await AddVarBinaryColumnMax("Customers", "CustomerImage")
			Await AddVarBinaryColumnMax("Customers", "SignatureImage")

			Await AddNVarCharField("Customers", "AlternateNumberStreet", 50)
			Await AddNVarCharField("Customers", "AlternateAddressStreet", 255)
			Await AddNVarCharField("Customers", "AlternateAddressStreet2", 255)
			Await AddNVarCharField("Customers", "AlternateCity", 255)
			Await AddNVarCharField("Customers", "AlternateRegion", 255)
			Await AddNVarCharField("Customers", "AlternatePostalCode", 255)
			Await AddNVarCharField("Customers", "AlternatePhone", 50)

			Await DatabaseHelpers.AddBitColumn("Customers", "UseAlternateAddress", False)
			' Widens the existing address columns to 255 characters, matching the alternate
			' address columns added above.
			Query = "ALTER TABLE Customers ALTER COLUMN AddressStreet nvarchar(255)"
			Await mAdo.SqlExecuteAsync(Query)
			Query = "ALTER TABLE Customers ALTER COLUMN AddressStreet2 nvarchar(255)"
			Await mAdo.SqlExecuteAsync(Query)
			Query = "ALTER TABLE Customers ALTER COLUMN AddressCity nvarchar(255)"
			Await mAdo.SqlExecuteAsync(Query)
			Query = "ALTER TABLE Customers ALTER COLUMN AddressRegion nvarchar(255)"
			Await mAdo.SqlExecuteAsync(Query)
			Query = "ALTER TABLE Customers ALTER COLUMN AddressPostalCode nvarchar(255)"
			Await mAdo.SqlExecuteAsync(Query)

		Catch ex As Exception
			' A failure outside the per-row loops stops the migration at that step and is only
			' logged here, and no rollback is done, so earlier steps stay applied.
			WriteErrorLog(ex)
		End Try
	End Function
End Class
End Namespace
