' Loads the KeyboardMap table into a list, keeping only rows whose English and display texts are
' both non-empty; any exception is logged and yields Nothing instead of a list.
Imports PosExtensions.Common
Imports LormeTia
Imports SettingsHelpers
Imports SettingsHelpers.Misc

Public Class OnScreenKeyboard


    ''keyboard map
    Public Shared Async Function KeyboardMap() As Task(Of IEnumerable(Of KeyboardMap))
        Try
            Dim kbMap As New List(Of KeyboardMap)
            Dim selectCmd As String = "Select KeyboardMapId, EnglishText, DisplayText From KeyboardMap"
            Dim englishKey As String
            Dim displayKey As String

            Using sqlCon As New SqlClient.SqlConnection(ConnectionString.ConnString)
                sqlCon.Open()
                Dim sqlCmd As New SqlClient.SqlCommand(selectCmd, sqlCon)
                Dim rsKeyboardMap As SqlClient.SqlDataReader = Await sqlCmd.ExecuteReaderAsync

                Do While Await rsKeyboardMap.ReadAsync
                    englishKey = DbHelpers.StringOrDefault(rsKeyboardMap.Item("EnglishText"), String.Empty)
                    displayKey = DbHelpers.StringOrDefault(rsKeyboardMap.Item("DisplayText"), String.Empty)
                    ' A null text falls back to the empty default passed above, so a row with
                    ' either text null or empty is skipped; a null id becomes 0.
                    If englishKey.Length > 0 AndAlso displayKey.Length > 0 Then
                        Dim k As New KeyboardMap
                        k.KeyboardMapId = DbHelpers.IntOrDefault(rsKeyboardMap.Item("KeyboardMapId"), 0)
                        k.EnglishText = englishKey
                        k.DisplayText = displayKey
                        kbMap.Add(k)
                    End If
                Loop
                sqlCmd.Dispose() : rsKeyboardMap.Close() : sqlCon.Close() : sqlCon.Dispose()
            End Using

            ' With no usable rows this is an empty list, not Nothing.
            Return kbMap
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function


End Class
