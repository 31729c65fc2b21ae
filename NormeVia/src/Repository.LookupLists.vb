' Builds description and value lists from menu categories and tax rates fetched through
' HttpClient. Each method turns the fetched records into DescriptionIntegerValuePair entries whose
' Value holds the record's id. On any exception each method logs it and returns Nothing rather
' than an empty list, so callers must check for Nothing.
Imports LormeTia
Imports LormeTia.Enums
Imports WelsanexPosExtensions.Extensions
Imports CloudClient
Imports SettingsHelpers
Partial Public Class Repository
    Private Async Function GetRegularMenuCategoriesValueList() As Task(Of List(Of DescriptionIntegerValuePair))
        Try
            Dim retVal As New List(Of DescriptionIntegerValuePair)
            Dim allmenuCategories As IEnumerable(Of MenuCategory) = Await Me.HttpClient.MenuCategoriesList(False, False, False)
            ' The enumerable is copied into a List so it can be sorted in place. Sorting before
            ' filtering keeps the result ordered by MenuCategoryName.
            Dim tempList As New List(Of MenuCategory)(allmenuCategories)
            ' CompareTo uses culture-sensitive ordering. A category whose name is Nothing on the
            ' left side throws, which ends in the catch and a Nothing result.
            tempList.Sort(Function(x, y) x.MenuCategoryName.CompareTo(y.MenuCategoryName))
            ' Only categories whose MenuTypeId equals 1 are kept; the method below is the same
            ' except that it keeps 2.
            Dim menuCategories = tempList.Where(Function(x) x.MenuTypeId = 1)
            For Each pair In menuCategories
                retVal.Add(New DescriptionIntegerValuePair With {.Description = pair.MenuCategoryName, .Value = pair.MenuCategoryId})
            Next
            Return retVal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Private Async Function GetBarMenuCategoriesValueList() As Task(Of List(Of DescriptionIntegerValuePair))
        Try
            Dim retVal As New List(Of DescriptionIntegerValuePair)
            Dim allmenuCategories As IEnumerable(Of MenuCategory) = Await Me.HttpClient.MenuCategoriesList(False, False, False)
            Dim tempList As New List(Of MenuCategory)(allmenuCategories)
            tempList.Sort(Function(x, y) x.MenuCategoryName.CompareTo(y.MenuCategoryName))
            Dim menuCategories = tempList.Where(Function(x) x.MenuTypeId = 2)
            For Each pair In menuCategories
                retVal.Add(New DescriptionIntegerValuePair With {.Description = pair.MenuCategoryName, .Value = pair.MenuCategoryId})
            Next
            Return retVal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Private Async Function GetTaxRatesValueList() As Task(Of List(Of DescriptionIntegerValuePair))
        Try
            Dim retVal As New List(Of DescriptionIntegerValuePair)
            Dim taxes As IEnumerable(Of Tax) = Await Me.HttpClient.TaxRatesList()
            For Each tax In taxes
                ' The three tax values are summed and multiplied by 100, and CStr formats the
                ' result by the current culture. For example, Tax1Value 0.05, Tax2Value 0.025 and
                ' Tax3Value 0 with TaxRateId 3 and TaxName State give "7.5% [ID:3/State]".
                Dim pairDescription As String = CStr(100 * (tax.Tax1Value + tax.Tax2Value + tax.Tax3Value)) & "% [ID:" & CStr(tax.TaxRateId) & "/" & tax.TaxName & "]"
                retVal.Add(New DescriptionIntegerValuePair With {.Description = pairDescription, .Value = tax.TaxRateId})
            Next
            Return retVal

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
