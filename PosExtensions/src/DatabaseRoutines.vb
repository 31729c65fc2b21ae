' Builds SQL Server connection strings from registry settings, adapts SQL text to SQL Server
' syntax and saves location settings by key. The connection-string functions read the Database
' registry section (or CallCenter, for a call-center start), decrypt the stored password and
' choose integrated or user/password login, with SqlServerDatabaseName supplying the database
' part. SqlLiteral escapes values placed between single quotes, and the Save functions use it to
' build Update statements that run through mAdo.SqlExecuteAsync. Most functions catch their own
' exceptions and return a fallback value, usually after logging.
Imports PosExtensions.Utilities
Imports Microsoft.VisualBasic
Imports SettingsHelpers

Public Module DatabaseRoutines

    ''' <summary>
    ''' Rewrites a statement for SQL Server. If the input is Nothing, the first Replace throws, the
    ''' error is logged and an empty string is returned.
    ''' </summary>
    Public Function CleanSql(ByVal tmpSql As String) As String

        Try

            Dim tmp As String = String.Empty

            tmp = tmpSql
            ' Quotes are doubled before the # swap, so quotes made from # stay single. Example:
            ' "#a# it's" becomes "#a# it''s" and then "'a' it''s".
            tmp = tmp.Replace("'", "''")
            ' Empty or whitespace-only text skips the # check, and a lone # is left as it is.
            If Len(Trim(tmp)) > 0 Then
                If CountCharacters(tmp, Asc("#")) > 1 Then
                    'THEORY - HANDLES CSV DATA
                    tmp = tmp.Replace("#", "'")
                End If
            End If
            ' Maps the VB function names Now() and CDbl to their SQL Server forms GetDate() and
            ' Float.
            tmp = tmp.Replace("Now()", "GetDate()")
            tmp = tmp.Replace("CDbl", "Float")

            CleanSql = tmp

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            CleanSql = String.Empty
        End Try

    End Function

    Public Function ConnStringCallCenter() As String

        Try
            ConnStringCallCenter = ConnectionString.ConnectionStringNoProviderCallCenter()
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the literal "Error" is returned as the connection string, so the caller's
            ' Open fails instead of this call.
            ConnStringCallCenter = "Error"
        End Try

    End Function

    ''' <summary>
    ''' Counts characters by scanning the UTF-16 little-endian bytes of the text and comparing only
    ''' the first byte of each two-byte code unit with the given code.
    ''' </summary>
    Public Function CountCharacters(ByVal sText As String, ByRef charAsciiCode As Short) As Integer

        Try

            Dim iLoop As Integer
            Dim pos As Integer
            Dim byText() As Byte

            byText = System.Text.Encoding.Unicode.GetBytes(sText)

            ' Step 2 visits only the first byte of each code unit. For an empty string UBound is
            ' -1, so the loop never runs and the result is 0.
            For iLoop = 0 To UBound(byText) Step 2

                If byText(iLoop) = charAsciiCode Then
                    pos = pos + 1
                End If

            Next iLoop

            CountCharacters = pos

        Catch ex As Exception
            ' A Nothing string makes GetBytes throw, which ends here with a count of 0 and no log
            ' entry.
            CountCharacters = 0
        End Try

    End Function

    ''' <summary>
    ''' Returns a single quote on both the normal path and the error path.
    ''' </summary>
    Public Function DateChar() As String

        Try
            DateChar = "'"
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            DateChar = "'"
        End Try

    End Function

    Public Function SqlServerDatabaseName() As String

        Try

            ' Practice mode always uses a fixed training database name, whatever the registry
            ' holds.
            If MiscUtilities.IsPracticeModeEnabled() Then
                SqlServerDatabaseName = "AmigoPosTrainingDB"
            Else
                SqlServerDatabaseName = RegistryHelpers.RegRead("Database", "SqlServerDatabaseName")
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' If the registry read throws, a fixed default database name is used instead of an
            ' empty one.
            SqlServerDatabaseName = "AmigoPosDB"
        End Try

    End Function

    ''' <summary>
    ''' Always reads the Database registry section, whatever the startup mode, and appends the
    ''' database name from SqlServerDatabaseName.
    ''' </summary>
    Public Function SqlServerConnectionStringWithProvider() As String

        Try

            Dim tmp As String = ""

            ' A SqlServerSecurity value of "0" selects Windows integrated security. Any other
            ' value, empty included, uses the stored user and password.
            Dim bWindowsSecurity As Boolean = (RegistryHelpers.RegRead("Database", "SqlServerSecurity") = "0")
            Dim sSqlServerName As String = RegistryHelpers.RegRead("Database", "SqlServerName")
            Dim sSqlServerUser As String = RegistryHelpers.RegRead("Database", "SqlServerUser")
            ' The stored password is decrypted with "SqlServerPassword" as the second argument
            ' before it goes into the string.
            Dim sSqlServerPassword As String = StringEncryptionHelpers.Decrypt(RegistryHelpers.RegRead("Database", "SqlServerPassword"), "SqlServerPassword")
            Dim sSqlVersion As String = RegistryHelpers.RegRead("Database", "SqlVersion")

            If bWindowsSecurity = True Then
                tmp = "server=" & sSqlServerName & ";Integrated Security=SSPI;Persist Security Info=False;database=" & SqlServerDatabaseName()
            Else
                tmp = "server=" & sSqlServerName & ";uid=" & sSqlServerUser & ";pwd=" & sSqlServerPassword & ";database=" & SqlServerDatabaseName()
            End If

            ' The SqlVersion setting picks the Native Client provider prefix, for example "2012"
            ' gives "Provider=SqlNCLI11;server=...". Any other value leaves the string with no
            ' Provider part.
            If sSqlVersion = "2008" Then
                tmp = "Provider=SqlNCLI10;" & tmp
            ElseIf sSqlVersion = "2012" Then
                tmp = "Provider=SqlNCLI11;" & tmp
            ElseIf sSqlVersion = "2014" Then
                tmp = "Provider=SqlNCLI12;" & tmp
            ElseIf sSqlVersion = "2016" Then
                tmp = "Provider=SqlNCLI13;" & tmp
            End If

            SqlServerConnectionStringWithProvider = tmp

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            SqlServerConnectionStringWithProvider = String.Empty
        End Try
    End Function

    Public Function SQLServerConnectionStringNoProviderNoDatabase() As String

        Try

            ' A call-center start reads its server and login from the CallCenter section instead
            ' of Database. The result names no database and no provider.
            Dim registrySubKey As String = If(StartupParameters.IsCallCenter(), "CallCenter", "Database")

            Dim bWindowsSecurity As Boolean = (RegistryHelpers.RegRead(registrySubKey, "SqlServerSecurity") = "0")
            Dim sSqlServerName As String = RegistryHelpers.RegRead(registrySubKey, "SqlServerName")
            Dim sSqlServerUser As String = RegistryHelpers.RegRead(registrySubKey, "SqlServerUser")
            Dim sSqlServerPassword As String = StringEncryptionHelpers.Decrypt(RegistryHelpers.RegRead(registrySubKey, "SqlServerPassword"), "SqlServerPassword")

            If bWindowsSecurity = True Then
                SQLServerConnectionStringNoProviderNoDatabase = "server=" & sSqlServerName & ";Integrated Security=SSPI;Persist Security Info=False"
            Else
                SQLServerConnectionStringNoProviderNoDatabase = "server=" & sSqlServerName & ";uid=" & sSqlServerUser & ";pwd=" & sSqlServerPassword
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            SQLServerConnectionStringNoProviderNoDatabase = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Escapes a value for use inside a single-quoted SQL literal by doubling quotes, for example
    ''' O'Brien becomes O''Brien. Nothing becomes an empty string.
    ''' </summary>
    Friend Function SqlLiteral(ByVal value As String) As String

        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")

    End Function

    Public Async Function SaveBool(settingName As String, settingValue As Boolean) As Task(Of Boolean)

        Try
            ' Writes the Boolean as 1 or 0. An Update on a key with no row changes nothing, and no
            ' row is inserted.
            Await mAdo.SqlExecuteAsync("Update LocationSettingsBoolean Set SettingValue = " & If(settingValue, 1, 0) & " Where SettingKey = '" & SqlLiteral(settingName) & "'")
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function SaveNumeric(SettingName As String, SettingValue As Double) As Task(Of Boolean)

        Try
            ' Str formats with a period as the decimal separator whatever the culture, and puts a
            ' leading space before non-negative numbers, so 2.5 becomes " 2.5".
            Await mAdo.SqlExecuteAsync("Update LocationSettingsNumeric Set SettingValue = " & Str(SettingValue) & " Where SettingKey = '" & SqlLiteral(SettingName) & "'")
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function SaveString(SettingName As String, SettingValue As String) As Task(Of Boolean)

        Try

            Dim sql As String = String.Empty

            'EMBEDDED VALUES
            'ParseDelimeter = return false
            'POS Type - 0 for Fast Food, 1 for Table Service
            'TableServiceFirstEntree

            Await mAdo.SqlExecuteAsync("Update LocationSettingsStrings Set SettingValue = '" & SqlLiteral(SettingValue) & "' Where SettingKey = '" & SqlLiteral(SettingName) & "'")
            ' SqlExecuteAsync logs its own failures and returns -1 instead of throwing, so True
            ' means only that no exception reached this method.
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function
    
End Module
