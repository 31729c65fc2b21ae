' Looks up customer and caller-ID data and formats values for display, including phone numbers,
' padded text, email checks, customer names and delivery zones. The SQL lookups open their own
' connection from ConnString(False) per call, while the delivery-zone lookup goes through an
' AppDBContext. GetCallerIdLog feeds each stored phone through FormatPhoneCallerId, so phone
' settings passed to it shape the log output. Every method catches its own exceptions, passes them
' to WriteErrorLog and returns a fallback value, so callers see empty, zero, False or Nothing
' rather than an exception.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports LormeTia
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class _customerInfo


    Public Shared Function CleanPhoneNumber(phoneNumber As String) As String
        Try

            ' Only "(", ")" and "-" are removed below; spaces, dots and plus signs stay in the
            ' result.
            If phoneNumber Is Nothing Then Return String.Empty

            Dim sPhone As String = String.Empty
            phoneNumber = phoneNumber.Replace("(", sPhone)
            phoneNumber = phoneNumber.Replace(")", sPhone)
            Return phoneNumber.Replace("-", sPhone)

        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    Public Shared Function FormatPhoneCallerId(phoneNumber As String, phoneFormatSettings As PhoneFormatSettings) As String
        Try

            'phone settings
            If phoneNumber Is Nothing Then Return String.Empty

            ' Null settings fall back to groups of 3 and 3 digits with formatting on.
            If phoneFormatSettings Is Nothing Then
                phoneFormatSettings = New PhoneFormatSettings With
                {.PhoneNumberFormatLength = 10,
                    .PhoneNumberFormatLengthGroup1 = 3,
                    .PhoneNumberFormatLengthGroup2 = 3,
                    .PhoneNumberFormatLengthGroup3 = 7,
                    .PhoneNumberFormatNumbersOnly = False}
            End If

            Dim sPhone As String = String.Empty
            Dim iPhoneFormatLen = phoneFormatSettings.PhoneNumberFormatLength
            Dim iPhoneFormatLen1 = phoneFormatSettings.PhoneNumberFormatLengthGroup1
            Dim iPhoneFormatLen2 = phoneFormatSettings.PhoneNumberFormatLengthGroup2
            Dim iPhoneFormatLen3 = phoneFormatSettings.PhoneNumberFormatLengthGroup3
            phoneNumber = phoneNumber.Replace("(", sPhone)
            phoneNumber = phoneNumber.Replace(")", sPhone)
            phoneNumber = phoneNumber.Replace("-", sPhone)

            ' Input made only of brackets and dashes ends up empty here and returns an empty
            ' string.
            If phoneNumber.Length = 0 Then Return String.Empty

            If phoneFormatSettings.PhoneNumberFormatNumbersOnly Then Return phoneNumber

            ' With 3 and 3 groups, "5551234567" (10 > 6) becomes "555" & "-" & "123" & "-" &
            ' "4567", giving "555-123-4567".
            If Len(phoneNumber) > (iPhoneFormatLen1 + iPhoneFormatLen2) Then
                Return Left(phoneNumber, iPhoneFormatLen1) & "-" & Mid(phoneNumber, iPhoneFormatLen1 + 1, iPhoneFormatLen2) & "-" & Right(phoneNumber, Len(phoneNumber) - iPhoneFormatLen1 - iPhoneFormatLen2)
            Else
                ' Short numbers get at most two groups: "55512" gives "555-12", and "55" gives
                ' "55-" because Mid past the end yields an empty string.
                Return Left(phoneNumber, iPhoneFormatLen1) & "-" & Mid(phoneNumber, iPhoneFormatLen1 + 1, iPhoneFormatLen2)

            End If

        Catch ex As Exception
            WriteErrorLog(ex)
            ' Returns the number as stripped so far, not the original input.
            Return phoneNumber
        End Try
    End Function

    Public Shared Function PadSpaces(Text As String, Length As Integer) As String
        Try

            ' Cuts to Length characters first, then trims, then pads, so any result that reaches
            ' Return is exactly Length characters long.
            Dim sResponse As String = Text
            Dim iLen As Integer

            '2. If we don't need to pad string we shouldn't
            sResponse = Trim(Left(sResponse, Length))

            ' For example "  ab" with Length 5 trims to "ab" (length 2), and three spaces are
            ' added to give "ab   ".
            iLen = Len(sResponse)

            If iLen < Length Then
                For indx As Integer = 1 To Length - iLen
                    sResponse = sResponse & " "
                Next

            End If

            Return sResponse
        Catch ex As Exception
            WriteErrorLog(ex)
            ' A negative Length makes Left throw, and the untouched input is returned.
            Return Text
        End Try

    End Function
    Public Shared Function IsValidEmailNotAsync(EmailAddress As String) As Boolean

        Try
            Dim expressionEmail As String

            ' The pattern is not anchored, so a match anywhere in the string is enough, and text
            ' around an address still passes.
            expressionEmail = "\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*"

            If EmailAddress Is Nothing Then Return False

            If Regex.Match(EmailAddress, expressionEmail).Success Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Shared Function IsValidEmail(EmailAddress As String) As Boolean

        Try
            Dim expressionEmail As String

            ' Same pattern and test as IsValidEmailNotAsync; both run synchronously.
            expressionEmail = "\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*"

            If EmailAddress Is Nothing Then Return False

            If Regex.Match(EmailAddress, expressionEmail).Success Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Shared Async Function DeliveryZoneIdFromCustomerDetailsId(customerDetailsId As Integer) As Task(Of Integer)

        Try

            Using ctx As New AppDBContext
                ' DefaultIfEmpty(0) makes a missing CustomerDetailsId return 0, the same value
                ' returned on error, so 0 cannot tell the two cases apart.
                Return Await ctx.CustomerDetails _
                    .Where(Function(x) x.CustomerDetailsId = customerDetailsId) _
                    .Select(Function(x) x.DeliveryZoneId) _
                    .DefaultIfEmpty(0) _
                    .FirstOrDefaultAsync()

            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
            Return 0

        End Try

    End Function

    Public Shared Async Function FormatCustomerNameFromCustomerId(customerId As Integer, lastNameFirst As Boolean) As Task(Of String)
        'here we turn the customer id into the customer's name, last name first when lastNameFirst is true, otherwise first name first
        Try

            Dim sSQL As String = String.Empty
            Dim cnSQL As SqlConnection
            Dim cmdSQL As SqlCommand
            Dim rdr As SqlDataReader
            Dim strLastName As String = String.Empty
            Dim strFirstName As String = String.Empty

            ' CustomerId is passed as a parameter rather than concatenated into the SQL text.
            sSQL = "Select FirstName, LastName From Customers Where CustomerId = @CustomerId"
            cnSQL = New SqlConnection(ConnString(False))
            Using cnSQL
                cnSQL.Open()

                cmdSQL = New SqlCommand(sSQL, cnSQL)
                Using cmdSQL
                    cmdSQL.Parameters.AddWithValue("@CustomerId", customerId)
                    rdr = Await cmdSQL.ExecuteReaderAsync()
                    Using rdr
                        ' If several rows match, the last row read wins; if none match, both names
                        ' stay empty.
                        Do While Await rdr.ReadAsync()
                            strLastName = DbHelpers.StringOrDefault(rdr.Item("LastName"), String.Empty)
                            strFirstName = DbHelpers.StringOrDefault(rdr.Item("FirstName"), String.Empty)
                        Loop

                        cmdSQL.Dispose()
                        rdr.Close()
                        cnSQL.Close()
                        cnSQL.Dispose()
                    End Using
                End Using
            End Using

            'now format and output
            If lastNameFirst Then
                ' Names are joined with one space, so a customer with no row or no names yields "
                ' " rather than an empty string.
                Return strLastName & " " & strFirstName
            Else
                Return strFirstName & " " & strLastName
            End If

        Catch ex As Exception
            WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    Public Shared Async Function GetCallerIdLog(recordsToReturn As Integer, phoneFormatSettings As PhoneFormatSettings) As Task(Of IEnumerable(Of CallerIDLogInfo))

        Try

            Dim sSQL As String = String.Empty
            Dim cnSQL As SqlConnection
            Dim cmdSQL As SqlCommand
            Dim rdr As SqlDataReader
            Dim listCallerId = New List(Of CallerIDLogInfo)
            Dim callerObj As CallerIDLogInfo
            Dim dTime As Date
            Dim iCounter As Integer = 0

            ' Rows come newest first by LogId, and TOP limits them to recordsToReturn; a value of
            ' 0 returns no rows.
            sSQL = "Select Top (@RecordsToReturn) * From CallerIdEntries Order By LogId Desc"
            cnSQL = New SqlConnection(ConnString(False))
            Using cnSQL
                cnSQL.Open()

                cmdSQL = New SqlCommand(sSQL, cnSQL)
                Using cmdSQL
                    cmdSQL.Parameters.AddWithValue("@RecordsToReturn", recordsToReturn)
                    rdr = Await cmdSQL.ExecuteReaderAsync()
                    Using rdr
                        Do While Await rdr.ReadAsync()
                            ' The counter is a second cap on the same limit that TOP already
                            ' applies in SQL.
                            iCounter += 1

                            'push to class, then list
                            callerObj = New CallerIDLogInfo With
                                {.CallerIDLogID = DbHelpers.IntOrDefault(rdr.Item("LogId"), 0),
                                    .CallerIdName = DbHelpers.StringOrDefault(rdr.Item("CallerIdName"), "-"),
                                    .CallerIDLine = DbHelpers.IntOrDefault(rdr.Item("CallerIDLine"), 1),
                                    .CallerIdPhone = If(DbHelpers.StringOrDefault(rdr.Item("CallerIdPhone"), "").Length > 0, FormatPhoneCallerId(DbHelpers.StringOrDefault(rdr.Item("CallerIdPhone"), ""), phoneFormatSettings), "-")}
                            ' A null timestamp is shown as the current time rather than left
                            ' blank.
                            dTime = DbHelpers.DateOrDefault(rdr.Item("TimeDateStamp"), Now)
                            With callerObj
                                .CallerIDString = DbHelpers.StringOrDefault(rdr.Item("CallerIDString"), "-")
                                ' Uses the current culture's short date plus 12-hour time, for
                                ' example a date followed by "3:05 PM".
                                .CallerIDDateTime = dTime.ToString("d") & " " & dTime.ToString("h:mm tt")
                            End With
                            listCallerId.Add(callerObj)

                            If iCounter >= recordsToReturn Then Exit Do
                        Loop

                        cmdSQL.Dispose()
                        rdr.Close()
                        cnSQL.Close()
                        cnSQL.Dispose()
                    End Using
                End Using
            End Using

            Return listCallerId
        Catch ex As Exception
            WriteErrorLog(ex)
            ' On error this returns Nothing, not an empty list, so callers must check for Nothing
            ' before enumerating.
            Return Nothing
        End Try

    End Function



End Class
