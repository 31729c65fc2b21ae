' Loads modifier level definitions and the assignments that link regular menu items to modifier
' groups from SQL Server, for order entry and back office. Each shared async function opens its
' own connection from ConnectionString.ConnString(False) and reads rows with a data reader. It
' maps each column onto a new object, passing most values through fallback helpers, and returns
' the list. StartupParameters.IsCallCenter is the only shared state: StoreId is read from the row
' only in call-center mode. Any exception is logged and Nothing is returned instead of a list, so
' callers must check for Nothing.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports System.Data.SqlClient

Partial Public Class OrderEntry

    ''' <summary>
    ''' Reads every row of OptionalLevels with no filter or Order By, so the list follows whatever
    ''' order the database returns.
    ''' </summary>
    Public Shared Async Function RegularMenuModifierLevels(Optional skipImages As Boolean = False) As Task(Of IEnumerable(Of OptionalLevel))

        Try

            Dim modLevels = New List(Of OptionalLevel)

            Dim qString = $"Select * From OptionalLevels"

            Using conn As New SqlConnection(ConnectionString.ConnString(False))

                conn.Open()

                Dim cmd As New SqlCommand(qString, conn)

                Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                While Await reader.ReadAsync()

                    Dim lvl As New OptionalLevel

                    With lvl
                        .OptionalLevelId = reader("OptionalLevelId")
                        ' The text fields form a fallback chain. Caption falls back to "---",
                        ' Language2 and PrepText fall back to the caption, and PrepTextLangauge2
                        ' falls back to PrepText. For example, a row whose only text is the
                        ' caption "Extras" shows "Extras" in all four.
                        .ButtonCaption = StringOrDefault(reader("ButtonCaption"), "---")
                        .Visibility = reader("Visibility")
                        .Language2 = StringOrDefault(reader("Language2"), .ButtonCaption)
                        .PrepText = StringOrDefault(reader("PrepText"), .ButtonCaption)
                        .PrepTextLangauge2 = StringOrDefault(reader("PrepTextLangauge2"), .PrepText)
                        .ButtonImageId = reader("ButtonImageId")
                        .RecipeImageId = reader("RecipeImageId")
                        .QuantityMultiplier = reader("QuantityMultiplier")
                        .dnButtonBackground = StringOrDefault(reader("dnButtonBackground"), "DarkSlateGray")
                        ' Each colour is checked twice: the fallback covers an empty column, and
                        ' IsColor replaces stored text it does not accept with the same fallback
                        ' colour.
                        If IsColor(.dnButtonBackground) = False Then .dnButtonBackground = "DarkSlateGray"
                        .dnButtonImagePathFill = StringOrDefault(reader("dnButtonImagePathFill"), "White")
                        If IsColor(.dnButtonImagePathFill) = False Then .dnButtonImagePathFill = "White"
                        .dnButtonForeground = StringOrDefault(reader("dnButtonForeground"), "White")
                        If IsColor(.dnButtonForeground) = False Then .dnButtonForeground = "White"
                        .dnImageType = IntOrDefault(reader("dnImageType"), 0)
                        .dnImagePathId = IntOrDefault(reader("dnImagePathId"), 0)
                        ' The Original fields are copied after validation, so they hold the
                        ' checked colour the button starts with, not the raw column value.
                        .OriginaldnButtonBackground = .dnButtonBackground
                        .OriginaldnButtonForeground = .dnButtonForeground
                        ' The StoreId column is read only in call-center mode; elsewhere every
                        ' level gets store zero whatever the row holds.
                        If StartupParameters.IsCallCenter Then
                            .StoreId = StringOrDefault(reader("StoreId"), String.Empty)
                        Else
                            .StoreId = 0
                        End If
                        .VectorImage = StringOrDefault(reader("VectorImage"), Nothing)
                        .BitmapImage = IsByteNullOrEmpty(reader("BitmapImage"), Nothing)
                    End With

                    modLevels.Add(lvl)

                End While

                ' These explicit calls are skipped if an exception is thrown, but the Using block
                ' still disposes the connection.
                cmd.Dispose()
                reader.Close()
                conn.Close()
                conn.Dispose()

            End Using

            Return modLevels

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            ' A failure returns Nothing rather than an empty list, so an empty result and a failed
            ' read can be told apart.
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' A regularItemId of 0 selects every assignment; any other value filters to that item. Rows
    ''' come back mandatory first, but SortOrder is not used in the ordering here.
    ''' </summary>
    Public Shared Async Function RegularMenuModifierMapping(Optional regularItemId As Integer = 0) As Task(Of IEnumerable(Of MenuOptionalAssignment))

        Try

            Dim modLevels = New List(Of MenuOptionalAssignment)
            Dim qString As String

            If regularItemId = 0 Then
                qString = $"Select * From MenuOptionalAssignments Order By Mandatory Desc"
            Else
                qString = $"Select * From MenuOptionalAssignments Where RegularItemId = @RegularItemId Order By Mandatory Desc"
            End If

            Using conn As New SqlConnection(ConnectionString.ConnString(False))

                conn.Open()

                Dim cmd As New SqlCommand(qString, conn)
                ' The parameter is added in both cases; the unfiltered query has no @RegularItemId
                ' placeholder and simply ignores it.
                cmd.Parameters.AddWithValue("@RegularItemId", regularItemId)

                Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                While Await reader.ReadAsync()

                    Dim ma = New MenuOptionalAssignment

                    With ma
                        .MenuOptionalMapId = IntOrDefault(reader("MenuOptionalMapId"), 0)
                        .RegularItemId = IntOrDefault(reader("RegularItemId"), 0)
                        .OptionalGroupId = IntOrDefault(reader("OptionalGroupId"), 0)
                        .SortOrder = IntOrDefault(reader("SortOrder"), 0)
                        .Mandatory = BoolOrDefault(reader("Mandatory"), False)
                        If StartupParameters.IsCallCenter Then
                            .StoreId = StringOrDefault(reader("StoreId"), String.Empty)
                        Else
                            ' Outside call-center mode StoreId is set to the text "0", matching
                            ' the empty-string fallback type used above.
                            .StoreId = "0"
                        End If
                    End With

                    modLevels.Add(ma)

                End While

                cmd.Dispose()
                reader.Close()
                conn.Close()
                conn.Dispose()

            End Using

            Return modLevels

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Unlike RegularMenuModifierMapping, this always filters by item and also orders by SortOrder
    ''' within each Mandatory value. For example, rows (Mandatory False, SortOrder 1), (True, 3) and
    ''' (True, 2) come back as (True, 2), (True, 3), (False, 1).
    ''' </summary>
    Public Shared Async Function RegularMenuModifierMappingBackOffice(regularItemId As Integer) As Task(Of IEnumerable(Of MenuOptionalAssignment))

        Try

            Dim modLevels = New List(Of MenuOptionalAssignment)

            Dim qString = $"Select * From MenuOptionalAssignments Where RegularItemId = @RegularItemId Order By Mandatory Desc, SortOrder Asc"

            Using conn As New SqlConnection(ConnectionString.ConnString(False))

                conn.Open()

                Dim cmd As New SqlCommand(qString, conn)
                cmd.Parameters.AddWithValue("@RegularItemId", regularItemId)

                Dim reader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                While Await reader.ReadAsync()

                    Dim ma = New MenuOptionalAssignment

                    With ma
                        .MenuOptionalMapId = IntOrDefault(reader("MenuOptionalMapId"), 0)
                        .RegularItemId = IntOrDefault(reader("RegularItemId"), 0)
                        .OptionalGroupId = IntOrDefault(reader("OptionalGroupId"), 0)
                        .SortOrder = IntOrDefault(reader("SortOrder"), 0)
                        .Mandatory = BoolOrDefault(reader("Mandatory"), False)
                        If StartupParameters.IsCallCenter Then
                            ' Here the fallback for a missing store is 0 rather than an empty
                            ' string.
                            .StoreId = StringOrDefault(reader("StoreId"), 0)
                        Else
                            .StoreId = 0
                        End If
                    End With

                    modLevels.Add(ma)

                End While

                cmd.Dispose()
                reader.Close()
                conn.Close()
                conn.Dispose()

            End Using

            Return modLevels

        Catch ex As Exception

            ErrorLog.WriteErrorLog(ex)
            Return Nothing

        End Try

    End Function

End Class
