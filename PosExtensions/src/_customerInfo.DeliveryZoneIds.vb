' Looks up customer and delivery-zone IDs in the database, and each method returns 0 both when
' nothing matches and when an exception is caught and logged. The first two query through
' AppDBContext, and the third reads the Customers table with a parameterized SqlCommand. Callers
' therefore cannot tell a missing row from a failure.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Runtime
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers
Partial Public Class _customerInfo

    Public Shared Async Function CheckForExistingCustomer(phone As String) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' DefaultIfEmpty(0) turns an unknown phone into 0. With no ordering, duplicate
                ' phone numbers yield whichever matching row the database returns first.
                Return Await db.Customers.Where(Function(x) x.PhoneNumber = phone).Select(Function(x) x.CustomerId).DefaultIfEmpty(0).FirstOrDefaultAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "CheckForExistingCustomer", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 214)
            Return 0
        End Try
    End Function

    Public Shared Async Function DefaultDeliveryZoneId() As Task(Of Integer)
        Try
            Using db As New AppDBContext
                ' With no ordering, the default is whichever zone the database returns first. An
                ' empty table yields 0.
                Return Await db.DeliveryZones.Select(Function(x) x.DeliveryZoneId).DefaultIfEmpty(0).FirstOrDefaultAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DefaultDeliveryZoneId", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 226)
            Return 0
        End Try
    End Function

    Public Shared Async Function DeliveryZoneIdFromCustomerId(customerId As Integer) As Task(Of Integer)
        Try
            Dim deliveryZoneId As Integer = 0
            Dim sql As String = "Select DeliveryZoneId From Customers Where CustomerId = @CustomerId"
            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Dim cmd As New SqlCommand(sql, conn)
                ' Passing customerId as a parameter keeps the value out of the SQL text.
                cmd.Parameters.AddWithValue("@CustomerId", customerId)
                Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                ' If several rows matched, the last one read would win.
                While Await reader.ReadAsync()
                    deliveryZoneId = DbHelpers.IntOrDefault(reader("DeliveryZoneId"), 0)
                End While
                cmd.Dispose()
                reader.Close()
                conn.Close()
                conn.Dispose()
            End Using
            Return deliveryZoneId
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeliveryZoneIdFromCustomerId", "C:\Users\PosUser\Desktop\Amigo9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 248)
            ' A failure leaves the result identical to "customer not found".
            Return 0
        End Try
    End Function

End Class
