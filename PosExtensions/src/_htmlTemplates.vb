' Keeps HTML templates in the HtmlTemplates table, with delete, list and insert-or-update
' operations. Delete goes through mAdo.SqlExecuteAsync, while listing and saving each open their
' own SqlConnection from ConnString(False). Every method catches any exception, logs it with
' WriteErrorLog and reports failure through its return value, False or Nothing, rather than
' throwing. SaveTemplate chooses between insert and update from templateID, and HtmlTemplatesList
' returns the rows sorted by TemplateName.
Imports System.Data.SqlClient
Imports LormeTia
Imports SettingsHelpers
Imports SettingsHelpers.ConnectionString
Imports PosExtensions.Common

Public Class _HtmlTemplates

    Public Shared Async Function DeleteTemplate(TemplateID As Integer) As Task(Of Boolean)

        Try
            ' TemplateID is an Integer, so the concatenated SQL contains only its digits. True
            ' means no exception was thrown, not that a row was deleted.
            Await mAdo.SqlExecuteAsync("Delete From HtmlTemplates Where TemplateID = " & TemplateID.ToString)

            Return True


        Catch ex As Exception
            ex.WriteErrorLog()

            Return False
        End Try
    End Function


    Public Shared Async Function HtmlTemplatesList() As Task(Of IEnumerable(Of HTMLTemplateInfo))

        Dim reader As SqlDataReader = Nothing
        Dim command As SqlCommand = Nothing
        Dim connection As SqlConnection = Nothing

        Try
            Dim sqlString As String = String.Empty
            Dim templates As New List(Of HTMLTemplateInfo)

            sqlString = "Select * From HtmlTemplates Order By TemplateName"

            connection = New SqlConnection(ConnString(False))
            connection.Open()

            command = New SqlCommand(sqlString, connection)
            reader = Await command.ExecuteReaderAsync()
            While Await reader.ReadAsync()
                Dim newTemplate As New HTMLTemplateInfo
                With newTemplate
                    ' Null columns fall back to 0 or an empty string. The name is trimmed, and
                    ' doubled single quotes in the template body are collapsed, so It''s becomes
                    ' It's.
                    .TemplateID = CInt(If(Not IsDBNullStd(reader("TemplateID")), reader("TemplateID"), 0))
                    .TemplateName = Microsoft.VisualBasic.Strings.Trim(CStr(If(Not IsDBNullStd(reader("TemplateName")), reader("TemplateName"), "")))
                    .Template = CType(If(Not IsDBNullStd(reader("Template")), reader("Template"), ""), String)
                    .Template = .Template.Replace("''", "'")
                End With

                templates.Add(newTemplate)
            End While
            ' Finally repeats this cleanup, so the reader, command and connection are also
            ' released when a read or the mapping throws.
            command.Dispose()
            reader.Close()
            connection.Close()

            connection.Dispose()

            Return templates

        Catch ex As Exception
            ex.WriteErrorLog()

            ' Failure yields Nothing rather than an empty list, so callers must check for it.
            Return Nothing
        Finally
            If reader IsNot Nothing Then reader.Close()
            If command IsNot Nothing Then command.Dispose()
            If connection IsNot Nothing Then connection.Dispose()
        End Try
    End Function

    Public Shared Async Function SaveTemplate(template As String, Optional templateID As Integer = Nothing, Optional templateName As String = "") As Task(Of Boolean)

        Dim connection As New SqlConnection

        Try
            Dim sqlString As String = String.Empty

            Dim command As SqlCommand
            Dim command2 As SqlCommand

            ' templateID defaults to Nothing, which is 0 for an Integer, so an omitted ID inserts
            ' a new row with templateName. Any other ID updates only the Template text, and
            ' templateName is ignored.
            If templateID = 0 Then
                connection = New SqlConnection(ConnString(False))
                connection.Open()

                command = New SqlCommand(
                "Insert Into HtmlTemplates (TemplateName, Template) Values (@TemplateName, @Template)",
                connection)
                command.Parameters.AddWithValue("@Template", template)
                command.Parameters.AddWithValue("@TemplateName", templateName)
                Await command.ExecuteNonQueryAsync()
                command.Dispose()
            Else
                'updating template
                connection = New SqlConnection(ConnString(False))
                connection.Open()

                command2 = New SqlCommand(
                "Update HtmlTemplates SET Template = @Template WHERE TemplateID = @TemplateID",
                connection)
                command2.Parameters.AddWithValue("@Template", template)
                command2.Parameters.AddWithValue("@TemplateID", templateID)
                Await command2.ExecuteNonQueryAsync()
                command2.Dispose()
            End If

            connection.Close()
            connection.Dispose()

            ' True is returned whether or not the update matched a row.
            Return True

        Catch ex As Exception
            ex.WriteErrorLog()

            Return False
        Finally
            connection.Dispose()
        End Try
    End Function
End Class
