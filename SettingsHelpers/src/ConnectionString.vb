''' <summary>
''' Connection strings of the store's SQL Server database, built from the Database registry
''' settings (the CallCenter ones for a call center start). A setting that reads empty gives the
''' local server and the AmigoPosDB database.
''' </summary>
Public Module ConnectionString

    ''' <summary>
    ''' The connection string without provider, e.g. "server=localhost;uid=sa;pwd=...;database=AmigoPosDB".
    ''' With withProvider the OLE DB provider part comes first.
    ''' </summary>
    Public Function ConnString(Optional withProvider As Boolean = False) As String
        Try
            Dim connectionText As String = BuildConnectionString(If(StartupParameters.IsCallCenter(), "CallCenter", "Database"))
            If withProvider Then connectionText = "Provider=SQLOLEDB;" & connectionText
            Return connectionText
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ConnString")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The call center database's connection string, from the CallCenter settings.
    ''' </summary>
    Public Function ConnectionStringNoProviderCallCenter() As String
        Try
            Return BuildConnectionString("CallCenter")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ConnectionStringNoProviderCallCenter")
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Only SqlServerSecurity "0" selects Windows authentication; otherwise the SQL login is used.
    ''' </summary>
    Private Function BuildConnectionString(registrySubKey As String) As String
        Dim serverName As String = RegistryHelpers.RegRead(registrySubKey, "SqlServerName")
        Dim databaseName As String = RegistryHelpers.RegRead(registrySubKey, "SqlServerDatabaseName")
        If String.IsNullOrEmpty(serverName) Then serverName = "localhost"
        If String.IsNullOrEmpty(databaseName) Then databaseName = "AmigoPosDB"

        If RegistryHelpers.RegRead(registrySubKey, "SqlServerSecurity") = "0" Then
            Return "server=" & serverName & ";Integrated Security=SSPI;Persist Security Info=False;database=" & databaseName
        End If
        Return "server=" & serverName & ";uid=" & RegistryHelpers.RegRead(registrySubKey, "SqlServerUser") & ";pwd=" & RegistryHelpers.RegRead(registrySubKey, "SqlServerPassword") & ";database=" & databaseName
    End Function

End Module
