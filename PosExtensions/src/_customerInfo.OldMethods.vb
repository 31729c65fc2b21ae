' Shared async helpers on the partial _customerInfo class read the phone number format settings,
' find a customer's tax-exempt flag through a customer detail row, insert a delivery zone and
' return its new id, and list a customer's detail ids. Each method catches every exception, writes
' it to the error log and returns a fallback value instead of throwing. Entity Framework contexts
' serve the lookups, while the zone insert and id lookup use SqlClient commands on
' ConnString(False).
#Region " Imports "

Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common
Imports PosExtensions.Utilities

#End Region

Partial Public Class _customerInfo
#Region " Old Methods "

    ''' <summary>
    ''' Each setting is read with a default of 0 or False, and any failure yields a
    ''' PhoneFormatSettings left at its default values.
    ''' </summary>
    Public Shared Async Function GetPhoneFormatSettings() As Task(Of PhoneFormatSettings)
        Try
            Dim r As New PhoneFormatSettings
            r.PhoneNumberFormatLength = Convert.ToInt32(Await GetNumeric("PhoneNumberFormatLength", 0))
            r.PhoneNumberFormatLengthGroup1 = Convert.ToInt32(Await GetNumeric("PhoneNumberFormatLengthGroup1", 0))
            r.PhoneNumberFormatLengthGroup2 = Convert.ToInt32(Await GetNumeric("PhoneNumberFormatLengthGroup2", 0))
            r.PhoneNumberFormatLengthGroup3 = Convert.ToInt32(Await GetNumeric("PhoneNumberFormatLengthGroup3", 0))
            r.PhoneNumberFormatNumbersOnly = Await GetBool("PhoneNumberFormatNumbersOnly", False)
            Return r

        Catch ex As Exception
            WriteErrorLog(ex)
            Return New PhoneFormatSettings
        End Try
    End Function

    Public Shared Async Function GetTaxExemptStatusByCustomerDetailsId(customerDetailsId As Integer) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                Dim c As Integer
                ' FirstOrDefaultAsync on an Integer gives 0 when no detail row matches, so the
                ' next query then searches for CustomerId 0.
                c = Await (From x In db.CustomerDetails Where x.CustomerDetailsId = customerDetailsId Select x.CustomerId).FirstOrDefaultAsync
                ' DefaultIfEmpty(False) makes a missing customer produce False rather than an
                ' empty sequence.
                Dim r = Await (From x In db.Customers Where x.CustomerId = c Select x.TaxExempt).DefaultIfEmpty(False).FirstOrDefaultAsync
                Return r.Value
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function InsertDeliveryZoneAndReturnID(deliveryZone As DeliveryZone) As Task(Of Integer)
        Try
            Dim deliveryZoneId As Int32 = 0 'Integer
            Dim strSql As String
            With deliveryZone
                ' Only the zone name and description go in as parameters; the numeric columns are
                ' written straight into the SQL text.
                strSql = "Insert Into DeliveryZones (ButtonPosition, ZoneName, ZoneDescription, ZoneCharge, TaxRateId, Disable, FreeLimit) Values("
                strSql &= deliveryZone.ButtonPosition.ToString & ", "
                strSql &= "@InsertZoneName, "
                strSql &= "@InsertZoneDescription, "
                ' Str always uses a period as the decimal separator and puts a leading space
                ' before positive values, so Str(2.5) gives " 2.5" whatever the culture.
                strSql &= String.Empty & Microsoft.VisualBasic.Conversion.Str(.ZoneCharge).ToString & ", "
                strSql &= String.Empty & .TaxRateId.ToString & ", "
                ' If Disable holds a Boolean, negating True (-1 in VB) and taking the absolute
                ' value writes 1, while False writes 0.
                strSql &= String.Empty & Math.Abs(-.Disable.Value).ToString & ", "
                strSql &= String.Empty & Microsoft.VisualBasic.Conversion.Str(.FreeLimit).ToString & " "
                strSql &= ")"
            End With
            Using insertConnection As New SqlConnection(ConnString(False))
                Await insertConnection.OpenAsync()
                Using insertCommand As New SqlCommand(strSql, insertConnection)
                    insertCommand.Parameters.AddWithValue("@InsertZoneName", If(deliveryZone.ZoneName, String.Empty).ToString)
                    insertCommand.Parameters.AddWithValue("@InsertZoneDescription", If(deliveryZone.ZoneDescription, String.Empty).ToString)
                    Await insertCommand.ExecuteNonQueryAsync()
                End Using
            End Using

            ' The insert does not return the new key, so the id is read back by name, and Order By
            ' Desc picks the highest id when several zones share that name.
            strSql = "Select Top 1 DeliveryZoneId From DeliveryZones Where ZoneName = @ZoneName Order By DeliveryZoneId Desc "
            Using connection As New SqlConnection(ConnString(False))
                ' Open the connection. 
                connection.Open()
                ' Create the command. 
                Using command As New SqlCommand(strSql, connection)
                    command.Parameters.AddWithValue("@ZoneName", deliveryZone.ZoneName.ToString)
                    Using myReader As SqlDataReader = Await command.ExecuteReaderAsync()
                        ' Top 1 yields at most one row, and when no row is found deliveryZoneId
                        ' stays 0.
                        While Await myReader.ReadAsync
                            deliveryZoneId = IntOrDefault(myReader("DeliveryZoneId"), 0)
                        End While
                        command.Dispose()
                        myReader.Close()
                        connection.Close()
                        connection.Dispose()
                    End Using
                End Using
            End Using
            Return deliveryZoneId
        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0
        End Try
    End Function

#End Region
    ''' <summary>
    ''' The result is a list of detail ids, possibly empty, or Nothing after an error, so callers
    ''' must check for Nothing.
    ''' </summary>
    Private Shared Async Function GetCustomerDetailIds(customerId As Integer) As Task(Of IEnumerable(Of Integer))
        Try
            Using db As New AppDBContext
                Return Await (From x In db.CustomerDetails Where x.CustomerId = customerId Select x.CustomerDetailsId).ToListAsync
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
