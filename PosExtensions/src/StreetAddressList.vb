Imports LormeTia
Imports SettingsHelpers
Imports System.Data.Entity
Imports Microsoft.VisualBasic

Public Class StreetAddressList

    Public Shared Function GetStreets() As IEnumerable(Of String)
        Try
            Using DB As New AppDBContext

                Dim temp As List(Of String) = (From x In DB.CustomerDetails Where x.Street IsNot Nothing
                                               Order By x.Street Select x.Street).Distinct.ToList

                'Remove numbers that were added from the same field
                'Previously, number fields (StreetNumber) had to be stored in street names, at this point should be storing them everywhere itentionally
                For Each listItem In temp.ToList
                    ' Drops names that are purely numeric, such as "123", from the street
                    ' choices.
                    If IsNumeric(listItem) Then temp.Remove(listItem)
                Next

                'Number any street that was stored incorrectly. (Anything not caught above - will be included both as a streetname and a number).
                Dim numStreets As List(Of String) = (From x In DB.CustomerDetails Where x.StreetNumber IsNot Nothing
                                                     Order By x.StreetNumber Select x.StreetNumber).Distinct.ToList
                ' Loops over a copy because removing from the list being enumerated would
                ' throw.
                For Each listItem In numStreets.ToList
                    ' A StreetNumber value is offered only if it is non-numeric and not
                    ' already a street name, so "Main St" appears once.
                    If (IsNumeric(listItem)) Or temp.Contains(listItem) Then numStreets.Remove(listItem)
                Next

                'Join Streets and NumbedStreets lists before sorting.
                Dim fullList = temp.Concat(numStreets).ToList
                ' Sorts again after merging, because the two lists were ordered separately.
                fullList.Sort(Function(x, y) x.CompareTo(y))

                'Return final list with all valid street addresses (Numbers and Street Names)
                Return fullList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of String)
        End Try
    End Function

End Class
