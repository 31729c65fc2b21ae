' Reads tax-rate rows from the Taxes table. Each row holds up to three numbered tax parts, and
' each part has alias, abbreviation, value and minimum columns. Every method opens its own
' connection from ConnectionString.ConnString(False), runs one query, reads it with an async
' reader and closes everything before returning, so calls share no state. The single-value lookups
' build the column name from TaxPart, while the Tax-returning methods map whole rows. Every method
' logs exceptions through ErrorLog and returns a fallback value rather than throwing.
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports LormeTia
Imports PosExtensions.Common

Public Class _taxRates
    ''' <summary>
    ''' Returns one part's value for a rate. TaxPart selects the column, so TaxID 4 with TaxPart 2
    ''' reads Tax2Value from the row whose TaxRateId is 4. Only TaxPart values 1 to 3 match columns
    ''' this class maps anywhere.
    ''' </summary>
    Public Shared Async Function getTaxRate(TaxID As Integer, TaxPart As Integer) As Task(Of Double)
        Try
            Dim AmountValue As Double = 0

            Dim selectString As String = "Select Tax" & TaxPart & "Value From Taxes Where TaxRateId = " & TaxID
            Using taxRateConnection As New SqlConnection(ConnectionString.ConnString(False))
                taxRateConnection.Open()
                Dim taxRateCommand As New SqlCommand(selectString, taxRateConnection)
                Dim rdr As SqlDataReader = Await taxRateCommand.ExecuteReaderAsync
                ' If several rows match, the loop keeps the last one; if none match, AmountValue
                ' stays 0.
                Do While Await rdr.ReadAsync
                    ' The field is converted implicitly to Double, so a DBNull value fails the
                    ' conversion and lands in the catch, which returns 0.
                    AmountValue = rdr("Tax" & TaxPart & "Value")
                Loop
                rdr.Close()
                taxRateCommand.Dispose()
                taxRateConnection.Close()
                taxRateConnection.Dispose()
            End Using

            Return AmountValue
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failure returns 0, the same result as a missing row, so callers cannot tell the
            ' two apart from the value alone.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Overload that maps a whole row into a Tax. When no row matches, the caller gets a Tax with
    ''' default property values, and Nothing comes back only after an exception. Unlike GetTaxRates,
    ''' it leaves TotalTax and Description unset.
    ''' </summary>
    Public Shared Async Function GetTaxRate(TaxRateID As Integer) As Task(Of Tax)
        Try
            Dim NewTax As New Tax

            Dim selectString As String = "Select * From Taxes Where TaxRateID=" & TaxRateID.ToString
            Using TaxRateConnection As New SqlConnection(ConnectionString.ConnString(False))
                TaxRateConnection.Open()
                Dim TaxRateCommand As New SqlCommand(selectString, TaxRateConnection)
                Dim rdr As SqlDataReader = Await TaxRateCommand.ExecuteReaderAsync
                ' A single Tax instance is reused, so with several matching rows the fields of the
                ' last row read are the ones returned.
                Do While Await rdr.ReadAsync
                    With NewTax
                        ' Each column goes through a DbHelpers call together with a fallback value
                        ' of the property's type: 0, False or String.Empty.
                        .TaxRateId = DbHelpers.IntOrDefault(rdr("TaxRateId"), 0)

                        .Enabled = DbHelpers.BoolOrDefault(rdr("Enabled"), False)
                        .TaxName = DbHelpers.StringOrDefault(rdr("TaxName"), String.Empty)
                        .ShortName = DbHelpers.StringOrDefault(rdr("ShortName"), String.Empty)
                        .Tax1Alias = DbHelpers.StringOrDefault(rdr("Tax1Alias"), String.Empty)
                        .Tax1Abb = DbHelpers.StringOrDefault(rdr("Tax1Abb"), String.Empty)
                        .Tax1Value = DbHelpers.DoubleOrDefault(rdr("Tax1Value"), 0)
                        .Tax1Minimum = DbHelpers.DoubleOrDefault(rdr("Tax1Minimum"), 0)
                        .Tax2Alias = DbHelpers.StringOrDefault(rdr("Tax2Alias"), String.Empty)
                        .Tax2Abb = DbHelpers.StringOrDefault(rdr("Tax2Abb"), String.Empty)
                        .Tax2Value = DbHelpers.DoubleOrDefault(rdr("Tax2Value"), 0)
                        .Tax2Minimum = DbHelpers.DoubleOrDefault(rdr("Tax2Minimum"), 0)
                        .Tax3Alias = DbHelpers.StringOrDefault(rdr("Tax3Alias"), String.Empty)
                        .Tax3Abb = DbHelpers.StringOrDefault(rdr("Tax3Abb"), String.Empty)
                        .Tax3Value = DbHelpers.DoubleOrDefault(rdr("Tax3Value"), 0)
                        .Tax3Minimum = DbHelpers.DoubleOrDefault(rdr("Tax3Minimum"), 0)

                    End With
                Loop
                rdr.Close()
                TaxRateCommand.Dispose()
                TaxRateConnection.Close()
                TaxRateConnection.Dispose()
            End Using

            Return NewTax
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the alias of one tax part, always from the row with TaxRateId 1, whatever rate the
    ''' caller is working with. For example, TaxPart 3 reads Tax3Alias.
    ''' </summary>
    Public Shared Async Function getTaxRateAlias(TaxPart As Integer) As Task(Of String)
        Try
            Dim AliasValue As String = String.Empty

            Dim selectString As String = "Select Tax" & TaxPart & "Alias From Taxes Where TaxRateId = 1"
            Using taxRateConnection As New SqlConnection(ConnectionString.ConnString(False))
                taxRateConnection.Open()
                Dim taxRateCommand As New SqlCommand(selectString, taxRateConnection)
                Dim rdr As SqlDataReader = Await taxRateCommand.ExecuteReaderAsync
                Do While Await rdr.ReadAsync
                    ' The field is converted implicitly to String. If a row matches but the alias
                    ' is DBNull, the conversion throws and the catch returns String.Empty.
                    AliasValue = rdr("Tax" & TaxPart & "Alias")
                Loop
                rdr.Close()
                taxRateCommand.Dispose()
                taxRateConnection.Close()
                taxRateConnection.Dispose()
            End Using

            Return AliasValue
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Unlike the other lookups, this is an instance method, so callers need a _taxRates object. It
    ''' returns the minimum for one part, so TaxPart 1 reads Tax1Minimum; no matching row, or an
    ''' error, yields 0.
    ''' </summary>
    Public Async Function GetTaxRateMinimumCharge(TaxRateId As Integer, TaxPart As Integer) As Task(Of Double)
        Try
            Dim AmountValue As Double = 0

            Dim selectString As String = "Select Tax" & TaxPart & "Minimum From Taxes Where TaxRateId = " & TaxRateId


            Using taxRateConnection As New SqlConnection(ConnectionString.ConnString(False))
                taxRateConnection.Open()
                Dim taxRateCommand As New SqlCommand(selectString, taxRateConnection)
                Dim rdr As SqlDataReader = Await taxRateCommand.ExecuteReaderAsync
                Do While Await rdr.ReadAsync
                    AmountValue = rdr("Tax" & TaxPart & "Minimum")
                Loop
                rdr.Close()
                taxRateCommand.Dispose()
                taxRateConnection.Close()
                taxRateConnection.Dispose()
            End Using

            Return AmountValue
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Returns every row in Taxes whether or not Enabled is set, in whatever order the server
    ''' produces, because the query has no ORDER BY. An empty table gives an empty list and an
    ''' exception gives Nothing, so callers must handle both cases.
    ''' </summary>
    Public Shared Async Function GetTaxRates() As Task(Of IEnumerable(Of Tax))
        Try
            Dim taxList As New List(Of Tax)

            Dim selectString As String = "Select * From Taxes"
            Using taxRateConnection As New SqlConnection(ConnectionString.ConnString(False))
                taxRateConnection.Open()
                Dim taxRateCommand As New SqlCommand(selectString, taxRateConnection)
                Dim rdr As SqlDataReader = Await taxRateCommand.ExecuteReaderAsync
                Do While Await rdr.ReadAsync
                    ' A new Tax is created for each row so that each list entry is independent.
                    Dim taxItem As New Tax
                    With taxItem
                        .TaxRateId = DbHelpers.IntOrDefault(rdr("TaxRateId"), 0)
                        .Enabled = DbHelpers.BoolOrDefault(rdr("Enabled"), False)
                        .TaxName = DbHelpers.StringOrDefault(rdr("TaxName"), String.Empty)
                        .ShortName = DbHelpers.StringOrDefault(rdr("ShortName"), String.Empty)
                        .Tax1Alias = DbHelpers.StringOrDefault(rdr("Tax1Alias"), String.Empty)
                        .Tax1Abb = DbHelpers.StringOrDefault(rdr("Tax1Abb"), String.Empty)
                        .Tax1Value = DbHelpers.DoubleOrDefault(rdr("Tax1Value"), 0)
                        .Tax1Minimum = DbHelpers.DoubleOrDefault(rdr("Tax1Minimum"), 0)
                        .Tax2Alias = DbHelpers.StringOrDefault(rdr("Tax2Alias"), String.Empty)
                        .Tax2Abb = DbHelpers.StringOrDefault(rdr("Tax2Abb"), String.Empty)
                        .Tax2Value = DbHelpers.DoubleOrDefault(rdr("Tax2Value"), 0)
                        .Tax2Minimum = DbHelpers.DoubleOrDefault(rdr("Tax2Minimum"), 0)
                        .Tax3Alias = DbHelpers.StringOrDefault(rdr("Tax3Alias"), String.Empty)
                        .Tax3Abb = DbHelpers.StringOrDefault(rdr("Tax3Abb"), String.Empty)
                        .Tax3Value = DbHelpers.DoubleOrDefault(rdr("Tax3Value"), 0)
                        .Tax3Minimum = DbHelpers.DoubleOrDefault(rdr("Tax3Minimum"), 0)
                        ' TotalTax sums the three part values, so values 5, 7 and 0 give 12.
                        .TotalTax = .Tax1Value + .Tax2Value + .Tax3Value
                        ' Description joins the name and the total, so a rate named Sales with a
                        ' total of 12 appears as "Sales (12)". The Double is formatted with the
                        ' current culture's default conversion.
                        .Description = .TaxName.ToString & " (" & .TotalTax & ")"
                    End With
                    taxList.Add(taxItem)
                Loop

                rdr.Close()
                taxRateCommand.Dispose()
                taxRateConnection.Close()
                taxRateConnection.Dispose()
            End Using

            Return taxList
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
