' Loads three lookup lists for the inventory screens. Suppliers and units are read with plain
' SqlDataReader queries, and adjustment reasons come from the AppDBContext entity set. Each method
' opens its own connection or context, and none depends on another. On any exception a method
' writes to ErrorLog and returns Nothing instead of throwing, so callers must handle Nothing as
' well as an empty list.
Imports System.Data.Entity
Imports System.Data.SqlClient

Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common.DbHelpers

Namespace InventoryModule

Partial Public Class InventoryHelpers

#Region "Suppliers"

    ''' <summary>
    ''' Gets a list of Inventroy Suppliers 
    ''' </summary>
    ''' <returns>IEnumerable<Supplier></Supplier></returns>
    Public Shared Async Function GetInventorySuppliersList() As Task(Of IEnumerable(Of Supplier))

        ' Any failure, from opening the connection to reading a column, ends up in the Catch, so
        ' the caller never receives a partly filled list.
        Try
            Dim rdr As SqlDataReader
            Dim lstSupplier As New List(Of Supplier)
            Dim tmpSupplier As Supplier

            ' Because rows are read by column name, the table must contain every column named
            ' below, or the read throws. Order By gives the list its alphabetical order by
            ' supplier name.
            Dim sql As String = "Select * From Suppliers Order By Supplier"
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlCommand(sql, cn)
                rdr = Await cmd.ExecuteReaderAsync

                While Await rdr.ReadAsync
                    tmpSupplier = New Supplier

                    ' Each column goes through a helper whose second argument is the fallback
                    ' value for that field.
                    tmpSupplier.SupplierId = IntOrDefault(rdr("SupplierId"), 0)
                    tmpSupplier.Supplier1 = StringOrDefault(rdr("Supplier"), String.Empty)
                    tmpSupplier.Disable = BoolOrDefault(rdr("Disable"), False)
                    tmpSupplier.Address = StringOrDefault(rdr("Address"), String.Empty)
                    tmpSupplier.Phone = StringOrDefault(rdr("Phone"), String.Empty)
                    tmpSupplier.Hours = StringOrDefault(rdr("Hours"), String.Empty)
                    tmpSupplier.AdditionalNotes = StringOrDefault(rdr("AdditionalNotes"), String.Empty)
                    ' IsPreferred falls back to True, unlike Disable, so a supplier whose value
                    ' takes the fallback is treated as preferred.
                    tmpSupplier.IsPreferred = BoolOrDefault(rdr("IsPreferred"), True)

                    lstSupplier.Add(tmpSupplier)
                End While

                cmd.Dispose()
                rdr.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return lstSupplier
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetInventorySuppliersList")
            Return Nothing
        End Try

    End Function

#End Region 'Suppliers

#Region "Inventory Units"

    Public Shared Async Function GetInventoryUnitsList() As Task(Of IEnumerable(Of InventoryUnit))

        Try
            Dim rdr As SqlDataReader
            Dim lstInventoryUnit As New List(Of InventoryUnit)
            Dim tmpInventoryUnit As InventoryUnit

            ' The same rule applies here: every column read below must exist in InventoryUnits,
            ' and rows come back sorted by unit name.
            Dim sql As String = "Select * From InventoryUnits Order By InventoryUnit"
            Using cn As New SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd As New SqlCommand(sql, cn)
                rdr = Await cmd.ExecuteReaderAsync

                While Await rdr.ReadAsync
                    tmpInventoryUnit = New InventoryUnit

                    tmpInventoryUnit.InventoryUnitId = IntOrDefault(rdr("InventoryUnitId"), 0)
                    tmpInventoryUnit.InventoryUnit1 = StringOrDefault(rdr("InventoryUnit"), String.Empty)
                    tmpInventoryUnit.InventoryUnitAbbreviation = StringOrDefault(rdr("InventoryUnitAbbreviation"), String.Empty)
                    ' Pack and case descriptions fall back to "Packs" and "Cases" rather than
                    ' empty text, so such a unit still gets a label.
                    tmpInventoryUnit.PackDescription = StringOrDefault(rdr("PackDescription"), "Packs")
                    tmpInventoryUnit.CaseDescription = StringOrDefault(rdr("CaseDescription"), "Cases")

                    lstInventoryUnit.Add(tmpInventoryUnit)
                End While

                cmd.Dispose()
                rdr.Close()
                cn.Close()
                cn.Dispose()
            End Using

            Return lstInventoryUnit
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetInventoryUnitsList")
            Return Nothing
        End Try

    End Function

#End Region 'Inventory Units

#Region "Inventory Adjustment Reasons"

    Public Shared Async Function GetInventoryAdjustReasons() As Task(Of IEnumerable(Of InventoryAdjustReason))

        Try
            Using db As New AppDBContext
                ' ToListAsync loads every row before End Using disposes the context, and no sort
                ' order is applied, unlike the two lists above.
                Dim lst = Await db.InventoryAdjustReasons.ToListAsync
                Return New List(Of InventoryAdjustReason)(lst)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetInventoryAdjustReasons")
            Return Nothing
        End Try
    End Function

#End Region 'Inventory Adjustment Reasons

End Class

End Namespace
