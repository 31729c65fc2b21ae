' Runs customer lookups against the Customers table joined to CustomerDetails and turns each
' returned row into a CustomerSearchResult. Two search functions take a typed query and share the
' same column list, row mapping and ten-row limit. They differ only in which columns the query is
' matched against. The third lists a caller-chosen number of rows and also builds a padded
' one-line display string from caller-supplied phone format settings and placeholder texts. Each
' function opens its own connection from ConnectionString.ConnString(False), reads rows
' asynchronously, and logs any exception through ErrorLog.WriteErrorLog instead of throwing.
Imports SettingsHelpers
Imports Microsoft.VisualBasic

Imports LormeTia
Imports PosExtensions.Common
Imports System.Text.Json
Imports System.Threading.Tasks.Task
Imports System.Data.SqlClient

Partial Public Class _customerInfo

#Region "Public Methods"

    ''' <summary>
    ''' Phone searches match the query as a prefix of PhoneNumber or AlternatePhone, so "555" finds
    ''' "5551234" but not "1555000", while name searches match it anywhere in FirstName or LastName.
    ''' The query is bound as a parameter and joined to '%' inside SQL, so any % or _ typed by the
    ''' user still acts as a LIKE wildcard. Returns Nothing, not an empty list, when anything fails,
    ''' so callers must check for it.
    ''' </summary>
    Public Shared Async Function GetCustomersListSearchResults(searchQuery As String, isPhoneNumber As Boolean) As Task(Of IEnumerable(Of CustomerSearchResult))
        Try
            Dim customers As New List(Of CustomerSearchResult)
            ' The INNER JOIN drops customers with no CustomerDetails row and repeats a customer
            ' once per details row, so the ten results can include the same customer more than
            ' once.
            Dim sql As String = "SELECT TOP (10) Customers.CustomerId, Customers.FirstName, Customers.LastName, Customers.PhoneNumber, Customers.AlternatePhone, "
            sql &= "CustomerDetails.CustomerDetailsId, CustomerDetails.Street "
            sql &= "FROM Customers INNER JOIN CustomerDetails ON Customers.CustomerId = CustomerDetails.CustomerId "
            If isPhoneNumber Then
                sql = sql & "Where PhoneNumber Like @searchQuery + '%' Or AlternatePhone Like @searchQuery + '%'"
            Else
                sql = sql & "Where FirstName LIKE '%' + @searchQuery + '%' Or LastName LIKE '%' + @searchQuery + '%'"
            End If
            ' SQL Server applies TOP after ORDER BY, so the result is the ten matches with the
            ' earliest last names, not an arbitrary ten.
            sql &= " Order By LastName"

            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlCommand(sql, conn)
                    ' A Nothing query is bound as an empty string, which turns each pattern into
                    ' '%' or '%%'; that matches every row whose compared column is not NULL, so an
                    ' empty search returns the first ten customers by last name.
                    cmd.Parameters.AddWithValue("@searchQuery", If(searchQuery, String.Empty))
                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync()
                            Dim result As New CustomerSearchResult
                            With result
                                .CustomerDetailsId = DbHelpers.IntOrDefault(reader("CustomerDetailsId"), 0)
                                .FirstName = DbHelpers.StringOrDefault(reader("FirstName"), String.Empty)
                                .LastName = DbHelpers.StringOrDefault(reader("LastName"), String.Empty)
                                ' Trim keeps a missing first or last name from leaving a stray
                                ' space, e.g. "" and "Smith" give "Smith".
                                .FullNameText = Trim(.FirstName & " " & .LastName)
                                .Street = DbHelpers.StringOrDefault(reader("Street"), String.Empty)
                                Dim phoneNumber As String = DbHelpers.StringOrDefault(reader("PhoneNumber"), String.Empty)
                                ' Only the cleaned forms of the phone numbers are stored here; no
                                ' formatted PhoneNumberText is set, unlike in GetCustomersList.
                                .PhoneNumberClean = CleanPhoneNumber(phoneNumber)
                                Dim alternatePhone As String = DbHelpers.StringOrDefault(reader("AlternatePhone"), String.Empty)
                                .AlternatePhoneNumberClean = CleanPhoneNumber(alternatePhone)
                            End With
                            customers.Add(result)
                        Loop

                        cmd.Dispose()
                        reader.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using

            Return customers
        Catch ex As Exception
            ' The method name passed here identifies the failing call in the error log; the
            ' exception is swallowed and Nothing is returned.
            ErrorLog.WriteErrorLog(ex, "GetCustomersListSearchResults", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 839)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Combines both match rules in a single OR, so a row qualifies if either phone starts with the
    ''' query or either name contains it, and a digit string can also hit names containing those
    ''' digits. Ordering, the ten-row limit, the row mapping and the Nothing-on-failure result are
    ''' the same as in GetCustomersListSearchResults.
    ''' </summary>
    Public Shared Async Function GetCustomersListSearchResultsByNameAndPhone(searchQuery As String) As Task(Of IEnumerable(Of CustomerSearchResult))
        Try
            Dim customers As New List(Of CustomerSearchResult)
            Dim sql As String = "SELECT TOP (10) Customers.CustomerId, Customers.FirstName, Customers.LastName, Customers.PhoneNumber, Customers.AlternatePhone, "
            sql &= "CustomerDetails.CustomerDetailsId, CustomerDetails.Street "
            sql &= "FROM Customers INNER JOIN CustomerDetails ON Customers.CustomerId = CustomerDetails.CustomerId "
            sql = sql & "Where PhoneNumber Like @searchQuery + '%' Or AlternatePhone Like @searchQuery + '%' "
            sql = sql & "Or FirstName LIKE '%' + @searchQuery + '%' Or LastName LIKE '%' + @searchQuery + '%' "
            sql &= "Order By LastName"

            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlCommand(sql, conn)
                    cmd.Parameters.AddWithValue("@searchQuery", If(searchQuery, String.Empty))
                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync()
                            Dim result As New CustomerSearchResult
                            With result
                                .CustomerDetailsId = DbHelpers.IntOrDefault(reader("CustomerDetailsId"), 0)
                                .FirstName = DbHelpers.StringOrDefault(reader("FirstName"), String.Empty)
                                .LastName = DbHelpers.StringOrDefault(reader("LastName"), String.Empty)
                                .FullNameText = Trim(.FirstName & " " & .LastName)
                                .Street = DbHelpers.StringOrDefault(reader("Street"), String.Empty)
                                Dim phoneNumber As String = DbHelpers.StringOrDefault(reader("PhoneNumber"), String.Empty)
                                .PhoneNumberClean = CleanPhoneNumber(phoneNumber)
                                Dim alternatePhone As String = DbHelpers.StringOrDefault(reader("AlternatePhone"), String.Empty)
                                .AlternatePhoneNumberClean = CleanPhoneNumber(alternatePhone)
                            End With
                            customers.Add(result)
                        Loop

                        cmd.Dispose()
                        reader.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using

            Return customers
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetCustomersListSearchResultsByNameAndPhone", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 882)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unlike the searches, this takes no filter and has no ORDER BY, so SQL Server decides which
    ''' customers the TOP count returns. records is inserted into the SQL text as a number: 0
    ''' returns no rows, and a value SQL Server rejects, such as a negative count, lands in the
    ''' Catch. On failure this function returns an empty list rather than Nothing.
    ''' </summary>
    Public Shared Async Function GetCustomersList(records As Integer, phoneFormatSettings As PhoneFormatSettings, noNameEnteredText As String, noAddressEnteredText As String) As Task(Of IEnumerable(Of CustomerSearchResult))
        Try
            Dim customers As New List(Of CustomerSearchResult)
            Dim sql As String = "Select Top " & records & " Customers.CustomerId, Customers.PhoneNumber, Customers.LastName, Customers.FirstName, "
            sql &= "CustomerDetails.StreetNumber, CustomerDetails.Street, CustomerDetails.CustomerDetailsId FROM Customers INNER JOIN "
            sql &= "CustomerDetails ON Customers.CustomerId = CustomerDetails.CustomerId"

            Using conn As New SqlConnection(ConnectionString.ConnString(False))
                conn.Open()
                Using cmd As New SqlCommand(sql, conn)
                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync()
                            Dim result As New CustomerSearchResult
                            With result
                                .CustomerDetailsId = DbHelpers.IntOrDefault(reader("CustomerDetailsId"), 0)
                                .FirstName = DbHelpers.StringOrDefault(reader("FirstName"), String.Empty)
                                .LastName = DbHelpers.StringOrDefault(reader("LastName"), String.Empty)
                                ' Names read last-first here, e.g. "Smith John", the reverse of
                                ' the order used by the search functions.
                                .FullNameText = Trim(.LastName & " " & .FirstName)
                                .Street = DbHelpers.StringOrDefault(reader("StreetNumber"), String.Empty)
                                ' Street number and street are joined into Street, e.g. "12" and
                                ' "Main St" give "12 Main St"; Trim leaves just "Main St" when the
                                ' number is empty.
                                .Street = Trim(.Street & " " & DbHelpers.StringOrDefault(reader("Street"), String.Empty))
                                Dim phoneNumber As String = DbHelpers.StringOrDefault(reader("PhoneNumber"), String.Empty)
                                ' An empty phone number skips formatting and leaves
                                ' PhoneNumberText empty. PhoneNumberClean is then derived from
                                ' this formatted text rather than from the raw column.
                                .PhoneNumberText = If(phoneNumber.Length > 0, FormatPhoneCallerId(Convert.ToString(reader("PhoneNumber")), phoneFormatSettings), String.Empty)
                                .PhoneNumberClean = CleanPhoneNumber(.PhoneNumberText)

                                Dim nameText As String = .LastName & " " & .FirstName
                                ' With both names empty, nameText is a single space, so the
                                ' trimmed-length test catches it and the placeholder is shown;
                                ' FullNameText stays empty in that case.
                                If Len(Trim(nameText)) = 0 Then
                                    nameText = noNameEnteredText
                                End If
                                Dim addressText As String = .Street
                                ' A customer with neither street number nor street gets the
                                ' caller's placeholder text in the display line, while Street
                                ' itself stays empty.
                                If Len(Trim(addressText)) = 0 Then
                                    addressText = noAddressEnteredText
                                End If
                                Dim phoneText As String = FormatPhoneCallerId(.PhoneNumberClean, phoneFormatSettings)
                                ' Builds one display line from three pieces passed to PadSpaces
                                ' with widths 30, 15 and 40 and joined by two spaces, so the
                                ' entries can line up as columns in a list.
                                .CustomersListDisplay = PadSpaces(nameText, 30) & "  " & PadSpaces(phoneText, 15) & "  " & PadSpaces(addressText, 40)
                            End With
                            customers.Add(result)
                        Loop

                        cmd.Dispose()
                        reader.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using

            Return customers
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetCustomersList", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\PosExtensionsShared\Customers\_customerInfo.vb", 942)
            Return New List(Of CustomerSearchResult)
        End Try
    End Function

#End Region

End Class
