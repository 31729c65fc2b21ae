' Loads distinct, non-null customer city names asynchronously and returns them sorted; errors are
' logged and give an empty list.
Imports SettingsHelpers
Imports LormeTia
Imports System.Data.Entity

Public Class CitiesList

    Public Shared Async Function GetCities() As Task(Of IEnumerable(Of String))
        Try
            Using DB As New AppDBContext

                Dim temp As List(Of String) = Await (From x In DB.CustomerDetails Where x.City IsNot Nothing
                                                     Order By x.City Select x.City).Distinct.ToListAsync
                ' Sorts again in memory, since the order set before Distinct in the query is not
                ' guaranteed to survive it.
                temp.Sort(Function(x, y) x.CompareTo(y))

                Return temp

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of String)
        End Try
    End Function

End Class
