' Saves and reads customer-related records: it inserts a new customer account, rewrites a delivery
' zone, sets or clears a customer's online-order block, and builds a short name-and-phone label.
' Every method catches its own exceptions, logs them through WriteErrorLog, and returns 0, False
' or an empty string instead of throwing, so callers must check the result. Account inserts and
' block flags go through the AppDBContext context. The zone update uses raw SQL through mAdo, and
' the label query uses a direct SqlConnection built from ConnString(False).
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SqlClient
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Common.DialogResults
Imports PosExtensions.Customers
Imports PosExtensions.DevicesCommon
Imports PosExtensions.WebAddress
Imports SettingsHelpers

Partial Public Class _customerInfo

#Region "Customer Details Table"

    Public Shared Async Function SaveNewCustomerAccount(customerAccountInfo As CustomerAccount) As Task(Of Integer)

        Try

            Using db As New AppDBContext

                db.CustomerAccounts.Add(customerAccountInfo)

                Await db.SaveChangesAsync

                ' The id is read after SaveChangesAsync, so the key that the save writes back is
                ' returned. A return of 0 means the insert failed.
                Return customerAccountInfo.CustomerAccountId

            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0

        End Try

    End Function

    Public Shared Async Function UpdateDeliveryZone(deliveryZone As DeliveryZone) As Task(Of Boolean)

        Try
            Dim s As String = String.Empty
            With deliveryZone

                ' The statement is built by concatenation. Text fields pass through CleanSql
                ' first. Str always writes a period as the decimal separator. ButtonPosition
                ' becomes 1 when it is not numeric. Disable is stored as 1 or 0 because CInt(True)
                ' is -1 in VB and Math.Abs turns it into 1.
                s = "Update DeliveryZones Set " _
                & "ButtonPosition = " & If(IsNumeric(.ButtonPosition), .ButtonPosition, 1) & ", " _
                & "ZoneName='" & CleanSql(.ZoneName) & "', " _
                & "ZoneDescription='" & CleanSql(.ZoneDescription) & "', " _
                & "ZoneCharge = " & Str(.ZoneCharge) & ", " _
                & "TaxRateId = " & .TaxRateId & ", " _
                & "Disable=" & Math.Abs(CInt(.Disable)) & ", " _
                & "FreeLimit = " & Str(.FreeLimit) & " " _
                & "Where DeliveryZoneId = " & .DeliveryZoneId
            End With

            Await mAdo.SqlExecuteAsync(s)

            ' True only means the command ran without an exception. It does not confirm that a row
            ' with that DeliveryZoneId existed.
            Return True

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False

        End Try

    End Function

#End Region

#Region "Customers Table"

    ''' <summary>
    ''' Block Customer from placing online orders
    ''' </summary>
    Public Shared Async Function BlockCustomer(customerId As Integer, reason As String) As Task(Of Boolean)

        Try

            Using db As New AppDBContext

                ' FirstOrDefault returns Nothing for an unknown id, so the next line throws, and
                ' the catch turns that into False.
                Dim sqlitem = db.Customers.FirstOrDefault(Function(x) x.CustomerId = customerId)
                sqlitem.IsBlocked = True
                sqlitem.ReasonBlocked = reason
                Await db.SaveChangesAsync

            End Using

            Return True

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Unblock Customer from placing online orders
    ''' </summary>
    Public Shared Async Function UnblockCustomer(customerId As Integer) As Task(Of Boolean)

        Try

            Using db As New AppDBContext
                Dim sqlitem = db.Customers.FirstOrDefault(Function(x) x.CustomerId = customerId)
                ' Only the flag is cleared. ReasonBlocked keeps the text from the last block. An
                ' unknown id fails the same way as in BlockCustomer.
                sqlitem.IsBlocked = False
                Await db.SaveChangesAsync

            End Using

            Return True

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Format customer name and phone for an order screen
    ''' </summary>
    Public Shared Async Function GetCustomerNamePhone(customerDetailsId As Integer, phoneFormatSettings As PhoneFormatSettings) As Task(Of String)

        Try
            Dim retStr As String = String.Empty

            Dim firstName As String = String.Empty
            Dim lastName As String = String.Empty

            ' The label is keyed by the customer, so the details id is resolved to a customer id
            ' before the query runs.
            Dim customerId As Integer = Await CustomerIdFromCustomerDetailsId(customerDetailsId)

            Dim s As String = "SELECT LastName, FirstName, PhoneNumber " _
                & "FROM Customers Where CustomerId = @CustomerId"

            Dim dr As SqlDataReader

            Using cn As New SqlConnection(ConnString(False))
                cn.Open()
                Using cmd As New SqlCommand(s, cn)
                    cmd.Parameters.AddWithValue("@CustomerId", customerId)

                    dr = Await cmd.ExecuteReaderAsync

                    Do While Await dr.ReadAsync

                        firstName = PosExtensions.Common.DbHelpers.StringOrDefault(dr("FirstName"), String.Empty)
                        lastName = PosExtensions.Common.DbHelpers.StringOrDefault(dr("LastName"), String.Empty)

                        ' The last name is preferred and the first name is the fallback. The name
                        ' is trimmed, then cut to 10 characters, so "  Richardsonn " becomes
                        ' "Richardson ". Each returned row appends to the same string.
                        If Len(lastName) > 0 Then
                            retStr += Left(Trim(lastName), 10) & " "
                        Else
                            retStr += Left(Trim(firstName), 10) & " "
                        End If

                        Dim phoneNum As String = PosExtensions.Common.DbHelpers.StringOrDefault(dr("PhoneNumber"), String.Empty)
                        If phoneNum.Length > 0 Then

                            ' The label keeps a trailing space, such as "Smith 555-0100 " for name
                            ' and phone.
                            retStr += FormatPhoneCallerId(phoneNum, phoneFormatSettings) & " "

                        End If

                    Loop

                    cmd.Dispose()
                    dr.Close()
                    cn.Close()
                    cn.Dispose()
                End Using
            End Using

            Return retStr

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try

        ' This line is reached only after an exception. If the query finds no row, the method
        ' instead returns the empty retStr above.
        Return String.Empty

    End Function

#End Region

End Class
