' Loads bar modifier and bar prep button definitions from the database for order entry, and looks
' up the user on a terminal's most recent ticket. The two list loaders follow the same path: they
' build a query whose sort order comes from one shared setting, drop the visibility filter for
' back-office callers, read every row with a data reader, and map each column to a LormeTia
' object, using defaults for missing values and checking colours. Errors are written to the error
' log instead of being thrown, so callers must handle the fallback values.
Imports Amigo.Statics
Imports System.Data.SqlClient
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.OrderEntry
Imports PosExtensions.Common
Imports PosExtensions.Utilities
Imports Xamarin.Essentials

Partial Public Class OrderEntry
    ''' <summary>
    ''' Returns bar modifiers sorted by name or by button position, or Nothing if any step throws,
    ''' so callers must check for Nothing before iterating.
    ''' </summary>
    Public Shared Async Function BarModifiersList(Optional skipImages As Boolean = False, Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of Global.LormeTia.BarOptional))
        Try
            Dim sql As String = String.Empty
            Dim dt As SqlDataReader
            Dim barModifiers As New List(Of Global.LormeTia.BarOptional)

            sql = "Select * From BarOptionals Where Visibility<>0 Order By "
            ' The setting defaults to False, so ButtonPosition order is used unless it is turned
            ' on.
            If Await MiscUtilities.GetBool("OrderBarOptionalsAlphabetically", False) Then
                sql &= "BarOptionalName"
            Else
                sql &= "ButtonPosition"
            End If

            ' This depends on the exact text built above, including its trailing space. For
            ' example, "Select * From BarOptionals Where Visibility<>0 Order By ButtonPosition"
            ' becomes "Select * From BarOptionals Order By ButtonPosition", which also returns
            ' hidden rows.
            If isBackOffice Then sql = sql.Replace("Where Visibility<>0 ", String.Empty)
            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Dim command As New SqlCommand(sql, connection)
                dt = Await command.ExecuteReaderAsync()
                While Await dt.ReadAsync
                    Dim item As New Global.LormeTia.BarOptional

                    With item
                        ' This is the only column converted without a default, so a null id raises
                        ' an error and the whole call returns Nothing.
                        .BarOptionalId = Convert.ToInt32(dt("BarOptionalId"))
                        .BarOptionalName = StringOrDefault(dt("BarOptionalName"), "BAR MODIFIER NAME")
                        ' ItemName mirrors the resolved name, including the placeholder when the
                        ' column is null.
                        .ItemName = .BarOptionalName
                        ' When PrepText is null, it falls back to the name resolved on the line
                        ' above, so this order of steps matters.
                        .PrepText = StringOrDefault(dt("PrepText"), .BarOptionalName)
                        .ButtonPosition = IntOrDefault(dt("ButtonPosition"), 1)
                        .Visibility = IntOrDefault(dt("Visibility"), 2)
                        .Price = DoubleOrDefault(dt("Price"), 0)
                        .AllCategories = BoolOrDefault(dt("AllCategories"), True)
                        .Category1 = IntOrDefault(dt("Category1"), 0)
                        .Category2 = IntOrDefault(dt("Category2"), 0)
                        .Category3 = IntOrDefault(dt("Category3"), 0)
                        .Category4 = IntOrDefault(dt("Category4"), 0)
                        .Category5 = IntOrDefault(dt("Category5"), 0)
                        .ButtonImageId = IntOrDefault(dt("ButtonImageId"), 0)
                        .RevenueCenterId = IntOrDefault(dt("RevenueCenterId"), 0)
                        .ERPID = StringOrDefault(dt("ERPID"), String.Empty)
                        'circle colors
                        .dnButtonBackground = StringOrDefault(dt("dnButtonBackground"), "DarkSlateGray")
                        ' StringOrDefault only handles null values. This check also replaces
                        ' non-null text that MiscUtilities.IsColor rejects, so every colour field
                        ' ends up holding a value IsColor accepts.
                        If Not MiscUtilities.IsColor(.dnButtonBackground) Then .dnButtonBackground = "DarkSlateGray"
                        .dnButtonImagePathFill = StringOrDefault(dt("dnButtonImagePathFill"), "White")
                        If Not MiscUtilities.IsColor(.dnButtonImagePathFill) Then .dnButtonImagePathFill = "White"
                        .dnButtonForeground = StringOrDefault(dt("dnButtonForeground"), "White")
                        If Not MiscUtilities.IsColor(.dnButtonForeground) Then .dnButtonForeground = "White"
                        .dnImageType = IntOrDefault(dt("dnImageType"), 0)
                        .dnImagePathId = IntOrDefault(dt("dnImagePathId"), 0)
                        ' StoreId is read from the row only in call-center mode. Everywhere else
                        ' it is fixed at "0", whatever the table holds.
                        If (StartupParameters.IsCallCenter()) Then
                            .StoreId = StringOrDefault(dt("StoreId"), "0")
                        Else
                            .StoreId = "0"
                        End If
                        .VectorImage = StringOrDefault(dt("VectorImage"), "")
                        .BitmapImage = IsByteNullOrEmpty(dt("BitmapImage"), Nothing)
                    End With
                    barModifiers.Add(item)
                End While
                command.Dispose()
                dt.Close()
                connection.Close()
                connection.Dispose()
            End Using
            Return barModifiers
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the UserId on the highest TicketId for the given terminal. If the terminal has no
    ''' tickets, it returns 0. If the query throws, it logs the error and returns 1.
    ''' </summary>
    Private Shared Async Function GetLastValidUserIdEntityFramework(ByVal posStationId As Integer) As Task(Of Integer)
        Try

            Using db As New Global.LormeTia.AppDBContext
                ' Ordering by TicketId descending and taking the first element selects the newest
                ' ticket without loading the other rows.
                Dim userIdReturn = Await db.Tickets.Where(Function(x) x.TerminalId = posStationId).OrderByDescending(Function(x) x.TicketId).Select(Function(x) x.UserId).FirstOrDefaultAsync
                If userIdReturn Is Nothing Then
                    Return 0
                Else
                    Return userIdReturn
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Mirrors BarModifiersList for the BarPrep table and returns Nothing on failure. It reads the
    ''' same OrderBarOptionalsAlphabetically setting, so both lists always share one sort rule.
    ''' </summary>
    Public Shared Async Function BarPrepList(Optional skipImages As Boolean = False, Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of Global.LormeTia.BarPrep))
        Try
            Dim sql As String = String.Empty
            Dim dt As SqlDataReader
            Dim barPrepItems As New List(Of Global.LormeTia.BarPrep)
            sql = "Select * From BarPrep Where Visibility<>0 Order By "
            If Await MiscUtilities.GetBool("OrderBarOptionalsAlphabetically", False) Then
                sql &= "BarPrepName"
            Else
                sql &= "ButtonPosition"
            End If

            ' This depends on the query text matching exactly, as in BarModifiersList. When it
            ' does, back-office callers also receive rows with Visibility 0.
            If isBackOffice Then sql = sql.Replace("Where Visibility<>0 ", String.Empty)
            Using connection As New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Dim command As New SqlCommand(sql, connection)
                dt = Await command.ExecuteReaderAsync
                While Await dt.ReadAsync
                    Dim item As New Global.LormeTia.BarPrep

                    With item
                        ' Unlike the modifier loader, a null id becomes 0 here instead of raising
                        ' an error.
                        .BarPrepId = IntOrDefault(dt("BarPrepId"), 0)
                        .BarPrepName = StringOrDefault(dt("BarPrepName"), "BAR PREP ITEM")
                        .ButtonPosition = IntOrDefault(dt("ButtonPosition"), 0)
                        .BarPrepName = StringOrDefault(dt("PrepText"), .BarPrepName)
                        .Visibility = IntOrDefault(dt("Visibility"), 0)
                        .ButtonImageId = IntOrDefault(dt("ButtonImageId"), 0)
                        'circle colors
                        .dnButtonBackground = StringOrDefault(dt("dnButtonBackground"), "DarkSlateGray")
                        If Not MiscUtilities.IsColor(.dnButtonBackground) Then .dnButtonBackground = "DarkSlateGray"
                        .dnButtonImagePathFill = StringOrDefault(dt("dnButtonImagePathFill"), "White")
                        If Not MiscUtilities.IsColor(.dnButtonImagePathFill) Then .dnButtonImagePathFill = "White"
                        .dnButtonForeground = StringOrDefault(dt("dnButtonForeground"), "White")
                        If Not MiscUtilities.IsColor(.dnButtonForeground) Then .dnButtonForeground = "White"
                        .dnImageType = IntOrDefault(dt("dnImageType"), 0)
                        .dnImagePathId = IntOrDefault(dt("dnImagePathId"), 0)
                        ' These are copied after the IsColor fallbacks, so the stored originals
                        ' are valid colours even when the row's own values were not.
                        .OriginaldnButtonBackground = .dnButtonBackground
                        .OriginaldnButtonForeground = .dnButtonForeground
                        ' Every item starts unselected, whatever the row contains.
                        .IsSelected = False
                        .StoreId = If(StartupParameters.IsCallCenter(), StringOrDefault(dt("StoreId"), "0"), "0")
                        .VectorImage = StringOrDefault(dt("VectorImage"), "")
                        .BitmapImage = IsByteNullOrEmpty(dt("BitmapImage"), Nothing)
                    End With

                    barPrepItems.Add(item)
                End While
                command.Dispose()
                dt.Close()
                connection.Close()
                connection.Dispose()
            End Using
            ' The list can be empty but is never Nothing on this path. A Nothing result means an
            ' error was logged.
            Return barPrepItems
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
