' Reads the enabled receipt printers from the database; if the query throws, it logs the exception
' and returns an empty list instead.
Imports LormeTia
Imports SettingsHelpers
Imports System.Data
Imports System.Data.Entity

Public Class SettingsEditorHelpers

    Public Shared Async Function GetDataServiceReceiptPrinters() As Task(Of IEnumerable(Of DataServiceReceiptPrinter))
        Try
            Using xdb As New AppDBContext
                ' ToListAsync is awaited inside the Using block so that the query finishes before
                ' the context is disposed.
                Dim results = Await xdb.DataServiceReceiptPrinters.Where(
                    Function(x) x.IsEnabled).ToListAsync()
                Return results
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of DataServiceReceiptPrinter)
        End Try
    End Function


End Class
