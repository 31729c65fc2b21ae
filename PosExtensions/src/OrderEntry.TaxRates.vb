' Reads and writes tax-rate records: UpdateTaxRate saves a changed Tax through the Entity
' Framework context, and TaxRatesList loads every row of the Taxes table with a data reader,
' copying it column by column. Both log exceptions instead of throwing, and return False or
' Nothing to signal failure.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common
Imports System.Data.SqlClient

Partial Public Class OrderEntry

    Public Shared Async Function UpdateTaxRate(Tax As Tax) As Task(Of Boolean)
        Try
            Using _db As New AppDBContext()
                ' Marking the whole entity Modified attaches it without a prior load and makes
                ' SaveChanges write every mapped column from the given object, so the caller must
                ' pass a fully populated Tax, not just the changed fields.
                _db.Entry(Tax).State = Data.Entity.EntityState.Modified
                Await _db.SaveChangesAsync()
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function TaxRatesList() As Task(Of IEnumerable(Of Tax))
        Try
            Dim list As New List(Of Tax)
            Dim sql As String = "Select * From Taxes"
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Using cmd As New SqlClient.SqlCommand(sql, cn)
                    Using dr = Await cmd.ExecuteReaderAsync
                        Do While Await dr.ReadAsync()
                            Dim taxItem As New Tax
                            With taxItem
                                .TaxRateId = dr("TaxRateId")
                                .Enabled = dr("Enabled")
                                .TaxName = dr("TaxName")
                                .ShortName = dr("ShortName")
                                .Tax1Alias = dr("Tax1Alias")
                                .Tax1Abb = dr("Tax1Abb")
                                .Tax1Value = dr("Tax1Value")
                                .Tax1Minimum = dr("Tax1Minimum")
                                .Tax2Alias = dr("Tax2Alias")
                                .Tax2Abb = dr("Tax2Abb")
                                .Tax2Value = dr("Tax2Value")
                                .Tax2Minimum = dr("Tax2Minimum")
                                .Tax3Alias = dr("Tax3Alias")
                                .Tax3Abb = dr("Tax3Abb")
                                .Tax3Value = dr("Tax3Value")
                                .Tax3Minimum = dr("Tax3Minimum")
                                ' StoreId is read from the row only when running as a call center;
                                ' in any other setup it is set to 0 whatever the column holds.
                                If StartupParameters.IsCallCenter() Then
                                    .StoreId = DbHelpers.StringOrDefault(dr("StoreId"), String.Empty)
                                Else
                                    .StoreId = 0
                                End If
                            End With
                            list.Add(taxItem)
                        Loop
                        cmd.Dispose()
                        dr.Close()
                        cn.Close()
                        cn.Dispose()
                        ' Returning here still runs the disposal of all three Using blocks.
                        Return list
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing signals a failure, such as a missing column or a lost connection; an empty
            ' Taxes table instead gives an empty list.
            Return Nothing
        End Try
    End Function

End Class
