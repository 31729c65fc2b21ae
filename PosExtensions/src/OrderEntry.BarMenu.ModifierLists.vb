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
    ''' Builds the bar modifier buttons in one reader pass. Null columns take fixed defaults, for
    ''' example a missing PrepText becomes the modifier name.
    ''' </summary>
    Public Shared Async Function BarModifiersList(Optional skipImages As Boolean = False, Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of Global.LormeTia.BarOptional))
        Try
            Dim sql As String = String.Empty
            Dim dt As SqlDataReader
            Dim barModifiers As New List(Of Global.LormeTia.BarOptional)

            sql = "Select * From BarOptionals Where Visibility<>0 Order By "
            If Await MiscUtilities.GetBool("OrderBarOptionalsAlphabetically", False) Then
                sql &= "BarOptionalName"
            Else
                sql &= "ButtonPosition"
            End If

            ' The Replace must match the WHERE text above exactly, trailing space included, or
            ' back office silently keeps the visibility filter. Without the filter, hidden rows
            ' (Visibility 0) are listed too.
            If isBackOffice Then sql = sql.Replace("Where Visibility<>0 ", String.Empty)
            Dim connection As New SqlConnection(ConnectionString.ConnString(False))
            connection.Open()
            Dim command As New SqlCommand(sql, connection)
            dt = Await command.ExecuteReaderAsync()
            While Await dt.ReadAsync
                Dim item As New Global.LormeTia.BarOptional

                With item
                    ' Convert.ToInt32 throws on a null id, so the catch below returns Nothing for
                    ' the whole list rather than skipping the row.
                    .BarOptionalId = Convert.ToInt32(dt("BarOptionalId"))
                    .BarOptionalName = IsStringNullOrEmpty(dt("BarOptionalName"), "BAR MODIFIER NAME")
                    .ItemName = .BarOptionalName
                    .PrepText = IsStringNullOrEmpty(dt("PrepText"), .BarOptionalName)
                    .ButtonPosition = IsIntNullOrEmpty(dt("ButtonPosition"), 1)
                    .Visibility = IsIntNullOrEmpty(dt("Visibility"), 2)
                    .Price = IsDoubleNullOrEmpty(dt("Price"), 0)
                    .AllCategories = IsBoolNullOrEmpty(dt("AllCategories"), True)
                    .Category1 = IsIntNullOrEmpty(dt("Category1"), 0)
                    .Category2 = IsIntNullOrEmpty(dt("Category2"), 0)
                    .Category3 = IsIntNullOrEmpty(dt("Category3"), 0)
                    .Category4 = IsIntNullOrEmpty(dt("Category4"), 0)
                    .Category5 = IsIntNullOrEmpty(dt("Category5"), 0)
                    .ButtonImageId = IsIntNullOrEmpty(dt("ButtonImageId"), 0)
                    .RevenueCenterId = IsIntNullOrEmpty(dt("RevenueCenterId"), 0)
                    .ERPID = IsStringNullOrEmpty(dt("ERPID"), String.Empty)
                    'circle colors
                    .dnButtonBackground = IsStringNullOrEmpty(dt("dnButtonBackground"), "DarkSlateGray")
                    ' A stored value that is not a recognised colour gets the same default as a
                    ' null one.
                    If Not MiscUtilities.IsColor(.dnButtonBackground) Then .dnButtonBackground = "DarkSlateGray"
                    .dnButtonImagePathFill = IsStringNullOrEmpty(dt("dnButtonImagePathFill"), "White")
                    If Not MiscUtilities.IsColor(.dnButtonImagePathFill) Then .dnButtonImagePathFill = "White"
                    .dnButtonForeground = IsStringNullOrEmpty(dt("dnButtonForeground"), "White")
                    If Not MiscUtilities.IsColor(.dnButtonForeground) Then .dnButtonForeground = "White"
                    .dnImageType = IsIntNullOrEmpty(dt("dnImageType"), 0)
                    .dnImagePathId = IsIntNullOrEmpty(dt("dnImagePathId"), 0)
                    ' Only call-center startups read StoreId from the row. Every other startup
                    ' uses "0" whatever the column holds.
                    If (StartupParameters.IsCallCenter()) Then
                        .StoreId = IsStringNullOrEmpty(dt("StoreId"), "0")
                    Else
                        .StoreId = "0"
                    End If
                    .VectorImage = IsStringNullOrEmpty(dt("VectorImage"), "")
                    .BitmapImage = IsByteNullOrEmpty(dt("BitmapImage"), Nothing)
                End With
                barModifiers.Add(item)
            End While
            command.Dispose()
            dt.Close()
            connection.Close()
            connection.Dispose()
            Return barModifiers
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure returns Nothing, not an empty list, so callers must check for Nothing.
            Return Nothing
        End Try
    End Function

    Private Shared Async Function GetLastValidUserIdEntityFramework(ByVal posStationId As Integer) As Task(Of Integer)
        Try

            Using db As New Global.LormeTia.AppDBContext
                ' The highest TicketId at this terminal counts as the latest ticket. With no
                ' tickets the result is Nothing, which becomes 0.
                Dim userIdReturn = Await db.Tickets.Where(Function(x) x.TerminalId = posStationId).OrderByDescending(Function(x) x.TicketId).Select(Function(x) x.UserId).FirstOrDefaultAsync
                If userIdReturn Is Nothing Then
                    Return 0
                Else
                    Return userIdReturn
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed query yields 1, which differs from the 0 returned for a terminal with no
            ' tickets.
            Return 1
        End Try
    End Function

    Public Shared Async Function BarPrepList(Optional skipImages As Boolean = False, Optional isBackOffice As Boolean = False) As Task(Of IEnumerable(Of Global.LormeTia.BarPrep))
        Try
            Dim sql As String = String.Empty
            Dim dt As SqlDataReader
            Dim barPrepItems As New List(Of Global.LormeTia.BarPrep)
            sql = "Select * From BarPrep Where Visibility<>0 Order By "
            ' The prep list follows the same ordering setting as the bar modifier list.
            If Await MiscUtilities.GetBool("OrderBarOptionalsAlphabetically", False) Then
                sql &= "BarPrepName"
            Else
                sql &= "ButtonPosition"
            End If

            ' The Replace must match the WHERE text above exactly, trailing space included. Back
            ' office then also lists rows with Visibility 0.
            If isBackOffice Then sql = sql.Replace("Where Visibility<>0 ", String.Empty)
            Dim connection As New SqlConnection(ConnectionString.ConnString(False))
            connection.Open()
            Dim command As New SqlCommand(sql, connection)
            dt = Await command.ExecuteReaderAsync
            While Await dt.ReadAsync
                Dim item As New Global.LormeTia.BarPrep

                With item
                    .BarPrepId = IsIntNullOrEmpty(dt("BarPrepId"), 0)
                    .BarPrepName = IsStringNullOrEmpty(dt("BarPrepName"), "BAR PREP ITEM")
                    .ButtonPosition = IsIntNullOrEmpty(dt("ButtonPosition"), 0)
                    ' When PrepText has a value it replaces BarPrepName. The name read above only
                    ' fills in when PrepText is null or empty.
                    .BarPrepName = IsStringNullOrEmpty(dt("PrepText"), .BarPrepName)
                    .Visibility = IsIntNullOrEmpty(dt("Visibility"), 0)
                    .ButtonImageId = IsIntNullOrEmpty(dt("ButtonImageId"), 0)
                    'circle colors
                    .dnButtonBackground = IsStringNullOrEmpty(dt("dnButtonBackground"), "DarkSlateGray")
                    If Not MiscUtilities.IsColor(.dnButtonBackground) Then .dnButtonBackground = "DarkSlateGray"
                    .dnButtonImagePathFill = IsStringNullOrEmpty(dt("dnButtonImagePathFill"), "White")
                    If Not MiscUtilities.IsColor(.dnButtonImagePathFill) Then .dnButtonImagePathFill = "White"
                    .dnButtonForeground = IsStringNullOrEmpty(dt("dnButtonForeground"), "White")
                    If Not MiscUtilities.IsColor(.dnButtonForeground) Then .dnButtonForeground = "White"
                    .dnImageType = IsIntNullOrEmpty(dt("dnImageType"), 0)
                    .dnImagePathId = IsIntNullOrEmpty(dt("dnImagePathId"), 0)
                    ' The originals are captured after colour validation, so restoring them never
                    ' brings back an invalid colour.
                    .OriginaldnButtonBackground = .dnButtonBackground
                    .OriginaldnButtonForeground = .dnButtonForeground
                    .IsSelected = False
                    .StoreId = If(StartupParameters.IsCallCenter(), IsStringNullOrEmpty(dt("StoreId"), "0"), "0")
                    .VectorImage = IsStringNullOrEmpty(dt("VectorImage"), "")
                    .BitmapImage = IsByteNullOrEmpty(dt("BitmapImage"), Nothing)
                End With

                barPrepItems.Add(item)
            End While
            command.Dispose()
            dt.Close()
            connection.Close()
            connection.Dispose()
            Return barPrepItems
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Any failure returns Nothing, not an empty list, so callers must check for Nothing.
            Return Nothing
        End Try
    End Function

End Class
