' Moves customer addresses out of the Customers table into a new CustomerDetails table, one row
' per address. It then repoints Tickets at those rows and drops the old address and ticket
' customer columns. Both reader passes only build insert statements in sqlList. The inserts run
' only after both readers are closed. Tickets.CustomerDetailsId is added and filled while
' Tickets.CustomerId still exists, and the old columns are removed only after that.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports PosExtensions.Common
Imports LormeTia.StandardMessages
Imports CommunityToolkit.Mvvm.Messaging

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' One outer Try covers every step, so an exception at any point skips the remaining steps and
    ''' is written to the error log.
    ''' </summary>
    Private Async Function AddCustomerDetailsTable() As Task
        Try

            Dim sql As String
            ' IDENTITY with no seed numbers rows 1, 2, 3 in insert order. Street3 and StoreId are
            ' never filled by this migration, and IsSynced and RowGuid come from their defaults.
            sql = "Create Table CustomerDetails (CustomerDetailsId INT IDENTITY PRIMARY KEY, CustomerId Int, DeliveryZoneId Int, StreetNumber NVarChar(50), "
            sql = sql & "Street NVarChar(255), Street2 NVarChar(255), Street3 NVarChar(255), City NVarChar(255), Region NVarChar(255), PostalCode NVarChar(255), "
            sql = sql & "Notes NVarChar(255), Distance NVarChar(50), Duration NVarChar(50), Geocode NVarChar(50), "
            sql = sql & "StoreId NVarChar(36), IsSynced Bit Default 0, RowGuid UniqueIdentifier Default NewId())"
            await mAdo.SqlExecuteAsync(sql)
            
            ' These are reused by both passes and reassigned for every row.
            Dim intCustomerId As Integer
            Dim strDistance As String
            Dim strDuration As String
            Dim strGeoCode As String

            ' Statements from both passes collect here in read order: every primary address first,
            ' then every alternate address.
            Dim sqlList As New List(Of String)
            
            ' Every customer gets a primary row, even with empty address fields, because this
            ' query has no filter.
            sql = "Select CustomerId, NumberStreet, AddressStreet, AddressStreet2, AddressCity, AddressRegion, AddressPostalCode, AdditionalNotes, "
            sql = sql & "DeliveryZoneId, Distance, Duration, Geocode From Customers Order By CustomerId"
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(sql, cn)
                    Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                    While Await rdr.ReadAsync
                        ' A row that throws while being read or formatted is skipped silently, and
                        ' no CustomerDetails row is produced for it.
                        Try
                            ' A null CustomerId becomes 0, so its row would not match any real
                            ' customer.
                            intCustomerId = DbHelpers.IntOrDefault(rdr("CustomerId"), 0)
                            strDistance = DbHelpers.StringOrDefault(rdr("Distance"), "")
                            strDuration = DbHelpers.StringOrDefault(rdr("Duration"), "")
                            strGeoCode = DbHelpers.StringOrDefault(rdr("Geocode"), "")

                            sql = "Insert Into CustomerDetails (CustomerId, StreetNumber, Street, Street2, City, Region, PostalCode, Notes, DeliveryZoneId, Distance, Duration, Geocode) Values( "
                            ' Each text value passes through RemoveApostrophes before being placed
                            ' between N' quotes, because an apostrophe in the data would end the
                            ' literal.
                            sql = sql & intCustomerId.ToString & ", N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("NumberStreet"), "")) & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AddressStreet"), ""))
                            sql = sql & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AddressStreet2"), "")) & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AddressCity"), "")) & "' "
                            sql = sql & ", N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AddressRegion"), "")) & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AddressPostalCode"), ""))
                            sql = sql & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AdditionalNotes"), "")) & "' "
                            ' A null DeliveryZoneId is stored as zone 1. Distance, Duration and
                            ' Geocode are written as non-Unicode literals, without the N prefix.
                            sql = sql & ", " & DbHelpers.IntOrDefault(rdr("DeliveryZoneId"), 1) & ", '" & RemoveApostrophes(strDistance.ToString) & "', '" & RemoveApostrophes(strDuration.ToString) & "', '" & RemoveApostrophes(strGeoCode.ToString) & "' )"
                            sqlList.Add(sql)

                        Catch ex As Exception
                        
                        End Try

                    End While
                    rdr.Close()
                End Using
            End Using

            sql = "Select CustomerId, AlternateNumberStreet, AlternateAddressStreet, AlternateAddressStreet2, AlternateCity, "
            sql = sql & "AlternateRegion, AlternatePostalCode, AdditionalNotes, DeliveryZoneId, Distance, Duration, Geocode "
            ' Len returns NULL for a NULL street and ignores trailing spaces, so blank or
            ' whitespace-only alternate streets get no row. The alternate row reuses the
            ' customer's notes, zone, distance, duration and geocode.
            sql = sql & "From Customers Where Len(AlternateAddressStreet) > 0 Order By CustomerId"
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(sql, cn)
                    Dim rdr As SqlDataReader = Await cmd.ExecuteReaderAsync()
                    While Await rdr.ReadAsync
                        Try
                            intCustomerId = DbHelpers.IntOrDefault(rdr("CustomerId"), 0)
                            strDistance = DbHelpers.StringOrDefault(rdr("Distance"), "")
                            strDuration = DbHelpers.StringOrDefault(rdr("Duration"), "")
                            strGeoCode = DbHelpers.StringOrDefault(rdr("Geocode"), "")

                            sql = "Insert Into CustomerDetails (CustomerId, StreetNumber, Street, Street2, City, Region, PostalCode, Notes, DeliveryZoneId, Distance, Duration, Geocode) Values( "
                            sql = sql & intCustomerId.ToString & ", N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AlternateNumberStreet"), "")) & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AlternateAddressStreet"), ""))
                            sql = sql & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AlternateAddressStreet2"), "")) & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AlternateCity"), "")) & "' "
                            sql = sql & ", N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AlternateRegion"), "")) & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AlternatePostalCode"), ""))
                            sql = sql & "', N'" & RemoveApostrophes(DbHelpers.StringOrDefault(rdr("AdditionalNotes"), "")) & "' "
                            sql = sql & ", " & DbHelpers.IntOrDefault(rdr("DeliveryZoneId"), 1) & ", '" & RemoveApostrophes(strDistance.ToString) & "', '" & RemoveApostrophes(strDuration.ToString) & "', '" & RemoveApostrophes(strGeoCode.ToString) & "' )"
                            sqlList.Add(sql)

                        Catch ex As Exception

                        End Try
                    End While

                    rdr.Close()
                End Using
            End Using

            ' With customers 3 and 5, where only 5 has an alternate street, the new ids come out
            ' as 1 for customer 3 primary, 2 for customer 5 primary and 3 for customer 5
            ' alternate.
            For Each sqlCmd As String In sqlList
                await mAdo.SqlExecuteAsync(sqlCmd)
            Next

            ' The message goes to whatever recipients are registered for progress text, so it does
            ' not change the migration itself.
            WeakReferenceMessenger.Default.Send(New ProgramConcurrencyMessage() With {.Message = "Converting CustomerId to CustomerDetailsId in Tickets table"})
            await AddIntegerField("Tickets", "CustomerDetailsId")
            
            ' This runs while CustomerDetails is filled and Tickets.CustomerId still exists, so it
            ' can map each ticket's customer to a details row.
            await ConvertTicketsTableCustomerIdToCustomerDetailsId()
        
            ' The address data now lives in CustomerDetails, so these Customers columns can go.
            ' Dropping them before the inserts above would lose the addresses.
            Await DropColumn("Customers", "NumberStreet")
            Await DropColumn("Customers", "AddressStreet")
            Await DropColumn("Customers", "AddressStreet2")
            Await DropColumn("Customers", "AddressCity")
            Await DropColumn("Customers", "AddressRegion")
            Await DropColumn("Customers", "AddressPostalCode")
            Await DropColumn("Customers", "DeliveryZoneId")
            Await DropColumn("Customers", "Distance")
            Await DropColumn("Customers", "Duration")
            Await DropColumn("Customers", "Geocode")
            
            Await DropColumn("Customers", "AlternateNumberStreet")
            Await DropColumn("Customers", "AlternateAddressStreet")
            Await DropColumn("Customers", "AlternateAddressStreet2")
            Await DropColumn("Customers", "AlternateCity")
            Await DropColumn("Customers", "AlternateRegion")
            Await DropColumn("Customers", "AlternatePostalCode")
            ' UseAlternateAddress is dropped even though no read above copies it.
            Await DropColumn("Customers", "UseAlternateAddress")

            ' SQL Server refuses to drop a column that an index, foreign key or constraint still
            ' references, so those are removed before Tickets.CustomerId.
            Await DropIndex("Tickets", "Tickets$CUSTOMER_ID")
            Await DropForeignKey("Tickets", "CustomerId")
            Await DropConstraint("Tickets", "CustomerId")
            Await DropColumn("Tickets", "CustomerId")
       
        Catch ex As Exception
            ' The error is logged and not rethrown, so the caller sees the task complete normally
            ' even when the migration stopped partway.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function
End Class
End Namespace
