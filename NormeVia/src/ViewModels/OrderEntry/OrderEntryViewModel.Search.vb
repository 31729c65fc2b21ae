' Filters either the regular menu or the bar menu against the search text and publishes at most 25
' matches as name/id pairs in SearchResults. SearchQueryEntered stores new text and runs the
' search again at once, so the results always follow the latest query. Matching ignores case and
' surrounding spaces.
Imports System.ComponentModel
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports LormeTia
Imports SettingsHelpers

Namespace ViewModels.OrderEntry
Partial Public Class OrderEntryViewModel
    Inherits NormeVia.ViewModels.Base.BaseViewModel

    Public Sub SearchMenuItems()
        Try
            ' An empty or all-space query does nothing, so SearchResults keeps whatever the last
            ' real search produced.
            If Len(Trim(SearchQuery)) > 0 Then
                Dim query As String = Trim(SearchQuery).ToLower()
                Dim datalist As New List(Of DescriptionIntegerValuePair)
                If SearchRegularMenuSelected Then
                    ' A name matches on any substring, but a SKU matches only when the whole SKU
                    ' equals the query. For example, "ale" finds "Pale Ale" by name but not SKU
                    ' "ALE1". Sorting comes before Take, so the 25 kept are the alphabetically
                    ' first matches.
                    For Each f In (From x As RegularMenu In RegularMenuItems
                                   Where (x.ItemName IsNot Nothing AndAlso x.ItemName.ToLower().Contains(query)) OrElse
                                       (x.SKU IsNot Nothing AndAlso x.SKU.ToLower() = query)
                                   Order By x.ItemName).Take(25)
                        datalist.Add(New DescriptionIntegerValuePair With {.Description = f.ItemName, .Value = f.RegularItemId})
                    Next
                Else
                    ' Bar items follow the same rule, with the barcode taking the place of the SKU
                    ' and requiring an exact whole match.
                    For Each f In (From x As BarMenu In barMenuItems
                                   Where (x.ItemName IsNot Nothing AndAlso x.ItemName.ToLower().Contains(query)) OrElse
                                       (x.Barcode IsNot Nothing AndAlso x.Barcode.ToLower() = query)
                                   Order By x.ItemName).Take(25)
                        datalist.Add(New DescriptionIntegerValuePair With {.Description = f.ItemName, .Value = f.BarItemId})
                    Next
                End If

                ' A new list instance is assigned rather than the working list, so the property
                ' receives a fresh reference on every search.
                SearchResults = New List(Of DescriptionIntegerValuePair)(datalist)
                datalist = Nothing
            End If


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    Private Sub SearchQueryEntered(ByVal query As String)
        Try
            SearchQuery = query
            SearchMenuItems()
        Catch e As Exception
            ErrorLog.WriteErrorLog(e)
        End Try
    End Sub

End Class
End Namespace
