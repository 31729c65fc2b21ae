' Reads and updates button settings for the point-of-sale screens, and stores and loads images.
' Transaction and login buttons are read with SqlClient queries, and transaction buttons are
' written back with a string-built UPDATE. Images go through an Entity Framework context:
' SaveImageAndReturnId gives back an id that GetLoginScreenImage can use later to fetch the bytes.
' Every method catches exceptions, logs them under its own name and returns a fallback value, so
' callers must handle Nothing, False, True or 0 instead of an exception.
Imports LormeTia
Imports System
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports SettingsHelpers
Imports SettingsHelpers.ConnectionString
Imports SettingsHelpers.ErrorLog
Imports PosExtensions.Common.DbHelpers

Public Class UserInterface

    'Welsanex PoS
    Public Shared Async Function TransactionButtons(isBackOffice As Boolean) As Task(Of IEnumerable(Of uiTransactionButton))
        Try
            Dim transactionButtonList As New List(Of uiTransactionButton)
            Dim sqlName As String
            ' The back office also gets disabled buttons so they can be edited, while the till
            ' gets only enabled ones; the REFUND caption is left out in both cases.
            Dim disable As String = If(isBackOffice, "", "And Disable = 0")
            sqlName = "Select * From UiTransactionButtons Where " _
                & "(ButtonCaption <> 'REFUND') " & disable & " Order By ButtonPosition Asc"
            Using con = New SqlConnection(ConnString(False))
                Await con.OpenAsync()
                Using cmd = New SqlCommand(sqlName, con)
                    Using reader = Await cmd.ExecuteReaderAsync()
                        While Await reader.ReadAsync()

                            Dim transactionButton As New uiTransactionButton

                            With transactionButton
                                .ButtonId = IntOrDefault(reader("ButtonId"), 0)
                                .ButtonPosition = IntOrDefault(reader("ButtonPosition"), 1)
                                .Description = StringOrDefault(reader("Description"), "-")
                                .ButtonCaption = StringOrDefault(reader("ButtonCaption"), "-")
                                .Disable = BoolOrDefault(reader("Disable"), False)
                                .ButtonImageId = IntOrDefault(reader("ButtonImageId"), 0)
                            End With

                            'Disable Uber Eats button if required for demo purposes
                            If transactionButton.ButtonId = ButtonId.UberEats Then
                                ' Under a debugger the flag comes from a development registry
                                ' value that must equal "1"; otherwise it comes from the location
                                ' setting, which falls back to False.
                                Dim canAdd = If(Debugger.IsAttached, RegistryHelpers.RegRead("Development", "UberEatsEnabled") = "1",
                                                Await _locationSettings.BooleanSetting("UberEatsEnabled", False))

                                If canAdd = False Then
                                    ' Skips this row without adding it, so the button does not
                                    ' appear at all rather than showing as disabled.
                                    Continue While
                                End If
                            End If

                            transactionButtonList.Add(transactionButton)
                        End While
                    End Using
                End Using
            End Using

            Return transactionButtonList

        Catch ex As Exception
            WriteErrorLog(ex, NameOf(TransactionButtons))
            ' On failure the caller gets Nothing rather than an empty list, so it must check for
            ' null.
            Return Nothing
        End Try
    End Function

    'Welsanex PoS
    Public Shared Async Function UpdateTransactionButton(transactionButton As uiTransactionButton) As Task(Of Boolean)
        Try
            Dim msgTitle As String = String.Empty
            With transactionButton
                ' In VB, CInt(True) is -1, so Math.Abs stores Disable as 1 for True and 0 for
                ' False; both text fields pass through CleanSql before they are quoted.
                Await mAdo.SqlExecuteAsync("Update UiTransactionButtons Set " _
                    & "ButtonPosition=" & .ButtonPosition.ToString & ", " _
                    & "Description='" & CleanSql(.Description).ToString & "', " _
                    & "ButtonCaption='" & CleanSql(.ButtonCaption).ToString & "', " _
                    & "Disable=" & Math.Abs(CInt(.Disable)).ToString & " " _
                    & "Where ButtonId = " & .ButtonId.ToString)
            End With

            ' True only means no exception was thrown; an unmatched ButtonId still returns True.
            Return True

        Catch ex As Exception
            WriteErrorLog(ex, NameOf(UpdateTransactionButton))
            Return False
        End Try
    End Function

    Public Shared Async Function LoginButtonEnabled(loginButtonId As Integer) As Task(Of Boolean)
        Try
            ' With no matching row the button counts as enabled; if several rows match, the last
            ' one read wins.
            Dim enabled As Boolean = True
            Dim sqlName As String = ""
            sqlName = "Select Disable From UiLoginButtons Where ButtonId = " & loginButtonId
            Dim conns = New SqlConnection(ConnString(False))
            conns.Open()
            Dim cmds = New SqlCommand(sqlName, conns)
            Dim readers = Await cmds.ExecuteReaderAsync()
            While Await readers.ReadAsync
                enabled = Not BoolOrDefault(readers("Disable"), False)
            End While
            cmds.Dispose()
            readers.Close()
            conns.Close()
            conns.Dispose()
            Return enabled

        Catch ex As Exception
            WriteErrorLog(ex, NameOf(LoginButtonEnabled))
            ' On error the login button is treated as enabled, so a failed query does not hide it.
            Return True
        End Try
    End Function

    'Welsanex PoS
    Public Shared Async Function SaveImageAndReturnId(bitmap As Image) As Task(Of Integer)
        Try
            Using ctx As New AppDBContext()
                ctx.Images.Add(bitmap)
                Await ctx.SaveChangesAsync()
                ' ImageId is read from the same entity after the save, so it reflects the key as
                ' stored.
                Return bitmap.ImageId
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, NameOf(SaveImageAndReturnId))
            ' 0 is the failure value for the returned id.
            Return 0
        End Try
    End Function

    Public Shared Async Function GetLoginScreenImage(imageId As Integer) As Task(Of Byte())
        Try
            Using ctx As New AppDBContext
                ' FirstOrDefaultAsync returns Nothing when no image has this id, the same result
                ' as the error path.
                Return Await (From x In ctx.Images Where x.ImageId = imageId Select x.Image1).FirstOrDefaultAsync
            End Using

        Catch ex As Exception
            WriteErrorLog(ex, NameOf(GetLoginScreenImage))
            Return Nothing
        End Try
    End Function

End Class
