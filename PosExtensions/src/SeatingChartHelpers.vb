' Reads and writes the restaurant seating-chart data (charts, table layout rows, table status
' events and open tickets) and turns it into display values such as status colours, elapsed-time
' text and guest counts. Reads go through Entity Framework contexts or raw SqlClient readers, and
' writes are SQL strings sent to mAdo.SqlExecuteAsync. Each call opens and disposes its own
' context or connection, so no state is kept between calls apart from the DefaultRoom registry
' setting. RefreshSeatingChartDetails is the main entry point: it combines the layout rows, the
' open-ticket summary and a per-table status lookup into one list for drawing. Errors are written
' to the error log and become a fallback value rather than an exception.
Imports System.Data.Entity
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Conversion
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Information
Imports Microsoft.VisualBasic.Strings
Imports VB = Microsoft.VisualBasic.Strings

Public Class SeatingChartHelpers

    ''' <summary>
    ''' It takes a tableStatus and returns the appropriate color
    ''' </summary>
    ''' <param name="tableStatus">LormeTia.Enums.TableStatus</param>
    ''' <param name="tableStatusEnabled">True to use special colors, otherwise Table is shown as Red.</param>
    ''' <returns>String</returns>
    Public Shared Function ColorFromTableStatus(tableStatus As LormeTia.Enums.TableStatus, tableStatusEnabled As Boolean) As String
        ' The result is a colour name held as a string. Vacant, any status not listed below, and
        ' any exception all give DarkGreen.
        Dim returnValue As String = String.Empty
        Try
            Select Case tableStatus
                Case LormeTia.Enums.TableStatus.Vacant
                    returnValue = "DarkGreen"
                Case LormeTia.Enums.TableStatus.Occupied
                    ' When the per-status colours are turned off, every non-vacant status
                    ' collapses to Red, so the chart can only tell free tables from busy ones.
                    If tableStatusEnabled Then
                        returnValue = "DarkGoldenrod"
                    Else
                        returnValue = "Red"
                    End If
                Case LormeTia.Enums.TableStatus.FirstCourseDelivered
                    If tableStatusEnabled Then
                        returnValue = "DarkRed"
                    Else
                        returnValue = "Red"
                    End If
                Case LormeTia.Enums.TableStatus.ReFillsOffered
                    If tableStatusEnabled Then
                        returnValue = "Firebrick"
                    Else
                        returnValue = "Red"
                    End If
                Case LormeTia.Enums.TableStatus.CheckPresented
                    If tableStatusEnabled Then
                        returnValue = "Maroon"
                    Else
                        returnValue = "Red"
                    End If
                ' Both branches give Red, so this status looks the same whether or not per-status
                ' colours are enabled.
                Case LormeTia.Enums.TableStatus.CheckLaterRequested
                    If tableStatusEnabled Then
                        returnValue = "Red"
                    Else
                        returnValue = "Red"
                    End If
                Case LormeTia.Enums.TableStatus.CheckDelivered
                    If tableStatusEnabled Then
                        returnValue = "DarkMagenta"
                    Else
                        returnValue = "Red"
                    End If
                Case LormeTia.Enums.TableStatus.TableChanged
                    If tableStatusEnabled Then
                        returnValue = "DarkOrange"
                    Else
                        returnValue = "Red"
                    End If
                Case LormeTia.Enums.TableStatus.OrdersTaken
                    If tableStatusEnabled Then
                        returnValue = "Tomato"
                    Else
                        returnValue = "Red"
                    End If
                ' This branch also catches status values that are added to the enum later but not
                ' listed here, so such tables are drawn as vacant until a case is added for them.
                Case Else
                    returnValue = "DarkGreen"
            End Select
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            returnValue = "DarkGreen"
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' It gets the table status from the Db
    ''' </summary>
    ''' <param name="seatingChartId">Integer</param>
    ''' <returns>Integer</returns>
    Public Shared Async Function GetTableStatus(seatingChartId As Integer) As Task(Of Integer)
        Try
            ' An id of 0 returns 0 without querying the database, and so does the catch path
            ' further down; a real status comes only from a stored event or from the Vacant
            ' fallback.
            If seatingChartId = 0 Then Return 0
            Using dbContext As New LormeTia.AppDBContext
                ' The newest event wins, judged by the highest Id rather than by a timestamp, and
                ' archived events are skipped. For example, if a table has events 10 (Occupied)
                ' and 12 (CheckPresented), the result is CheckPresented.
                Dim tableStatusEvent = Await dbContext.TableStatusEvents.Where(Function(x) x.SeatingChartId = seatingChartId AndAlso x.Archived = 0).OrderByDescending(Function(x) x.Id).FirstOrDefaultAsync()
                If tableStatusEvent IsNot Nothing Then
                    Return tableStatusEvent.TableStatusId
                Else
                    ' A table with no unarchived events is reported as Vacant.
                    Return LormeTia.Enums.TableStatus.Vacant
                End If
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Given a SeatingChartDetailId, it returns if the table is currently occupied (True) or not (False).
    ''' </summary>
    ''' <param name="seatingChartDetailsId">Integer</param>
    ''' <returns>Boolean</returns>
    Public Shared Async Function GetTableInUse(seatingChartDetailsId As Integer) As Task(Of Boolean)
        Try
            ' An id of 0 never counts as in use. A failed query also returns False, so a database
            ' error makes the table look free.
            If seatingChartDetailsId = 0 Then Return False
            Using dbContext As New LormeTia.AppDBContext
                ' A ticket keeps the table in use until it is settled, voided, archived or checked
                ' in.
                Dim countOfOrders = Await dbContext.Tickets.CountAsync(Function(x) x.SeatingChartId = seatingChartDetailsId AndAlso x.Settled = 0 AndAlso
                                                      x.CheckIn = 0 AndAlso x.Void = 0 AndAlso x.Archived = 0)
                ' Any number of open tickets above zero counts as in use. For example, 2 open
                ' tickets give True.
                Return countOfOrders > 0
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Updates a Seating Chart item.
    ''' </summary>
    ''' <param name="SeatingChartInfo">LormeTia.SeatingChart</param>
    ''' <returns>Boolean</returns>
    Public Shared Async Function UpdateSeatingChart(SeatingChartInfo As LormeTia.SeatingChart) As Task(Of Boolean)
        Try
          Dim SQL As String = String.Empty

      ' The registry default is written before the SQL runs, so it stays changed even if the
      ' update below throws.
      If SeatingChartInfo.IsDefault = True Then SetDefaultSeatingChartID(SeatingChartInfo.SeatingChartsId)

          With SeatingChartInfo
            ' Single quotes in the caption are doubled, so that O'Brien becomes O''Brien inside
            ' the literal, and a Nothing caption is stored as empty text. CInt(True) is -1 in VB,
            ' so Math.Abs turns the Boolean into 1 or 0.
            SQL = "Update SeatingCharts Set " & "ButtonCaption = '" & If(.ButtonCaption, String.Empty).Replace("'", "''") & "', " & "Disable = " & Math.Abs(CInt(.Disable)).ToString & ", " &  "ImageId = " & .ImageId.ToString & String.Empty & String.Empty & String.Empty & " Where SeatingChartsId = " & .SeatingChartsId.ToString
          End With

          Await mAdo.SqlExecuteAsync(SQL)
      ' True means that the statement ran without throwing. It does not show how many rows
      ' changed.
      Return True
        Catch ex As Exception
          SettingsHelpers.ErrorLog.WriteErrorLog(ex)
      End Try
      Return False
    End Function

    ''' <summary>
    ''' Updates the SeatingChartDetails Table. Save after resizing or moving a Table.
    ''' </summary>
    ''' <param name="d">LormeTia.SeatingChartDetail</param>
    ''' <returns>Boolean</returns>
    Public Shared Async Function UpdateSeatingChartDetail(d As LormeTia.SeatingChartDetail) As Task(Of Boolean)
        Try
            Dim SQL As String = "Update SeatingChartDetails Set "

            With d
                SQL &= "TableCaption = '" & If(.TableCaption, String.Empty).Replace("'", "''") & "',"
                ' Math.Abs(CInt(...)) maps a VB Boolean (True = -1) to 1/0 for the bit columns.
                SQL &= "ShowCaption = " & Math.Abs(CInt(.ShowCaption)).ToString & ","
                SQL &= "RoomID = " & .RoomID.ToString & ","
                SQL &= "ImageOnly = " & Math.Abs(CInt(.ImageOnly)).ToString & ","
                SQL &= "MaximumGuests = " & d.MaximumGuests.ToString & ","
                ' Smoking, Window, Booth and Private are always written as 1, whatever the detail
                ' object holds, so any values set elsewhere are overwritten on every save.
                SQL &= "Smoking = " & Math.Abs(CInt(True)).ToString & ","
                SQL &= "Window = " & Math.Abs(CInt(True)).ToString & ","
                SQL &= "Booth = " & Math.Abs(CInt(True)).ToString & ","
                SQL &= "Private = " & Math.Abs(CInt(True)).ToString & ","
                ' ImageId, the font fields and AvgTurn are always reset to 0 by this update.
                SQL &= "ImageId = " & 0.ToString & ","


                ' Str is used because it always writes a period as the decimal separator, whatever
                ' the current culture, so that 12.5 stays "12.5" in the SQL. It also puts a
                ' leading space before non-negative numbers, which SQL ignores.
                SQL &= "PositionX = " & Str(.PositionX) & ","
                SQL &= "PositionY = " & Str(.PositionY) & ","

                SQL &= "FontColor = " & 0 & ","
                SQL &= "FontSize = " & 0 & ","
                SQL &= "FontBold = " & 0 & ","
                SQL &= "FontItalic = " & 0 & ","

                SQL &= "AvgTurn = " & 0 & ","

                SQL &= "ImageW = " & Str(.ImageW) & ","
                SQL &= "ImageH = " & Str(.ImageH) & ","

                SQL &= "StyleKey = '" & If(.StyleKey, String.Empty).Replace("'", "''") & "', "
                SQL &= "FillColor = '" & If(.FillColor, String.Empty).Replace("'", "''") & "',"
                SQL &= "LineColor = '" & If(.LineColor, String.Empty).Replace("'", "''") & "'"

                ' The detail row is matched on its SeatingChartId column, which is the same key
                ' that the position-only update and the delete below use.
                SQL &= " Where SeatingChartId = " & .SeatingChartId.ToString
            End With

            Await mAdo.SqlExecuteAsync(SQL)

            ' As with the other SQL writes, success only means that no exception was raised.
            Return True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Given elements details in a SeatingChartId it updates PositionX, PositionY, Width, and Height fields in the db
    ''' </summary>
    ''' <param name="SeatingChartDetailsId">Integer</param>
    ''' <param name="PositionX">Double</param>
    ''' <param name="PositionY">Double</param>
    ''' <param name="Width">Double</param>
    ''' <param name="Height">Double</param>
    ''' <returns>Boolean</returns>
    Public Shared Async Function UpdateSeatingChartPositionXY(SeatingChartDetailsId As Integer, PositionX As Double, PositionY As Double, Width As Double, Height As Double) As Task(Of Boolean)
        Try
            Dim SQL As String = String.Empty

            ' Only the geometry columns are written here, so captions, colours and flags keep
            ' their stored values. Width and Height go into ImageW and ImageH, the same columns
            ' that UpdateSeatingChartDetail fills.
            SQL = "Update SeatingChartDetails Set " & "PositionX = " & Str(PositionX) & "," & "PositionY = " & Str(PositionY) & ", " & "ImageW = " & Str(Width) & "," & "ImageH = " & Str(Height) & String.Empty & " Where SeatingChartId = " & SeatingChartDetailsId.ToString
            Await mAdo.SqlExecuteAsync(SQL)
            Return True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' It returns a List of SeatingChartDetails
    ''' </summary>
    ''' <returns>List(Of LormeTia.SeatingChartDetail)</returns>
    Public Shared Async Function SeatingChartDetails() As Task(Of IEnumerable(Of LormeTia.SeatingChartDetail))
        Try
            Using dbContext As New LormeTia.AppDBContext
                ' The whole SeatingChartDetails table is loaded, with no filter by chart or room.
                Dim itemsList = Await dbContext.SeatingChartDetails.ToListAsync
                For Each item In itemsList
                    ' Image-only items get a White line colour in the returned objects only.
                    ' Nothing is saved back, because SaveChanges is never called and the context
                    ' is disposed straight after.
                    If item.ImageOnly = True Then
                        item.LineColor = "White"
                    End If
                Next
                Return itemsList
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Saves a new event
    ''' </summary>
    ''' <param name="tableStatusEvent">LormeTia.TableStatusEvent</param>
    ''' <returns></returns>
    Public Shared Async Function SaveTableStatusEvent(tableStatusEvent As LormeTia.TableStatusEvent) As Task(Of Integer)

        Try
            Using dbContext = New LormeTia.AppDBContext()
                dbContext.TableStatusEvents.Add(tableStatusEvent)
                Await dbContext.SaveChangesAsync()
                ' The Id is read after SaveChangesAsync, which is when Entity Framework fills in a
                ' store-generated key. On failure the result is 0.
                Return tableStatusEvent.Id
            End Using
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Delete a SeatingChartDetail item
    ''' </summary>
    ''' <param name="SeatingChartDetailsId">Integer</param>
    ''' <returns>Boolean</returns>
    Public Shared Async Function DeleteSeatingChartDetail(SeatingChartDetailsId As Integer) As Task(Of Boolean)
        Try
            ' Every row whose SeatingChartID matches is removed, and True is returned even when no
            ' row matched.
            Dim SQL As String = "Delete From SeatingChartDetails Where SeatingChartID = " & SeatingChartDetailsId
            Await mAdo.SqlExecuteAsync(SQL)
            Return True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Given the SeatingChartID (1 to 5) and a boolean value to disable or not the Seating Chart
    ''' </summary>
    ''' <param name="seatingChartID">Integer</param>
    ''' <param name="isDisabled">Boolean</param>
    ''' <returns>Boolean</returns>
    Public Shared Async Function DisableSeatingChart(seatingChartID As Integer, isDisabled As Boolean) As Task(Of Boolean)
        Try
            ' Unlike the other updates, this one has no Math.Abs, so True is written as -1 and
            ' False as 0.
            Dim SQL As String = "Update SeatingCharts Set Disable = " & CInt(isDisabled) & " Where SeatingChartsID = " & seatingChartID
            Await mAdo.SqlExecuteAsync(SQL)
            Return True
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Given the SeatingChartId (SeatingChartDetailsId in DB) it returns all Orders not settled, void, archived or check in.
    ''' </summary>
    ''' <param name="seatingChartId">Integer</param>
    ''' <param name="itemNameLength">ItemNameLength</param>
    ''' <param name="userId">Current User Id</param>
    ''' <param name="allowCrossEdit">Allow cross processing of unprocessed orders</param>
    ''' <returns>IEnumerable(Of LormeTia.OrderWithDetails)</returns>
    Public Shared Async Function GetTableInUseOrders(seatingChartId As Integer, itemNameLength As Integer, userId As Integer, allowCrossEdit As Boolean) As Task(Of IEnumerable(Of LormeTia.OrderWithDetails))
        Try
            ' An id of 0 gives an empty list, while an exception gives Nothing, so callers have to
            ' handle both.
            If seatingChartId = 0 Then Return New List(Of LormeTia.OrderWithDetails)
            Dim SQL As String = String.Empty
            Dim returnList As New List(Of LormeTia.OrderWithDetails)

            SQL = "Select TicketId From Tickets Where Settled = 0 And CheckIn=0 And Void = 0 And Archived = 0 And SeatingChartId = " & seatingChartId.ToString

        ' Without cross edit, only tickets owned by the given user are returned. With it, every
        ' open ticket on the table is returned.
        If allowCrossEdit = False Then SQL &= " And UserId = " & userId

            Using mDb As New System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mDb.Open() 'Open Connection
                Dim mCmd As New System.Data.SqlClient.SqlCommand(SQL, mDb)
                Dim mDr As System.Data.SqlClient.SqlDataReader
                mDr = Await mCmd.ExecuteReaderAsync()
                While Await mDr.ReadAsync
                    Dim oOrder As New LormeTia.OrderWithDetails
                    ' Each ticket id from the reader leads to two more awaited calls, one for the
                    ' header and one for the lines. A table with n open tickets therefore costs 2n
                    ' extra lookups while the reader stays open.
                    oOrder.Order = Await OrderEntry.GetOrder(mDr.Item("TicketId"))
                    For Each d In Await OrderEntry.GetOrderDetails(mDr.Item("TicketId"), itemNameLength, False, "")
                        oOrder.OrderDetails.Add(d)
                    Next
                    returnList.Add(oOrder)
                End While
                mCmd.Dispose()
                mDr.Close() : mDb.Close() : mDb.Dispose() 'Reader & Connection Close
            End Using

            ' The list keeps the order in which the reader returned the tickets. No ORDER BY is
            ' applied.
            Return returnList
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the last SeatingChartId created in db
    ''' </summary>
    ''' <returns>Integer</returns>
    Public Shared Async Function GetNewSeatingChartId() As Task(Of Integer)
        Try
            Dim result As Integer = 0
            ' This returns the highest existing SeatingChartId, which is taken as the most
            ' recently created row. It only holds if ids grow with each insert.
            Dim SQL As String = "Select Top 1 SeatingChartId From SeatingChartDetails Order By SeatingChartId Desc"
            Using mDb As New System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mDb.Open() 'Open Connection
                Dim mCmd As New System.Data.SqlClient.SqlCommand(SQL, mDb)
                Dim mDr As System.Data.SqlClient.SqlDataReader
                mDr = Await mCmd.ExecuteReaderAsync()
                ' The query returns at most one row because of Top 1. With an empty table the loop
                ' never runs and the result stays 0.
                While Await mDr.ReadAsync
                    result = mDr.Item("SeatingChartId")
                End While
                mCmd.Dispose()
                mDr.Close() : mDb.Close() : mDb.Dispose() 'Reader & Connection Close
            End Using
            Return result
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Returns a List of TableInUseInfo
    ''' </summary>
    ''' <returns>List(Of LormeTia.TableInUseInfo)</returns>
    Public Shared Async Function TablesInUseList() As Task(Of IEnumerable(Of LormeTia.TableInUseInfo))
        Try
            Dim SQL As String = String.Empty
            Dim returnList As New List(Of LormeTia.TableInUseInfo)

            ' Only open tickets are included: not checked in, voided, settled or archived, and
            ' attached to a table (SeatingChartId > 0). The order total is worked out in SQL, and
            ' if any of its columns is NULL the whole sum is NULL.
            SQL = "Select SeatingChartId, TimeDateStamp, UserId, Guests, Subtotal+Tax1+Tax2+Tax3-Discount+GratuityAmount+SurchargeAmount+DeliveryCharge As OrderTotal From Tickets Where CheckIn = 0 And Void = 0 And Settled = 0 And Archived = 0 And SeatingChartId > 0"
            ' With VAT the taxes are already in the subtotal, so they drop out of the total.
            If Await PosExtensions.Utilities.MiscUtilities.GetBool("VatTax", False) Then SQL = SQL.Replace("+Tax1+Tax2+Tax3", String.Empty)

            Using mDb As New System.Data.SqlClient.SqlConnection(SettingsHelpers.ConnectionString.ConnString(False))
                mDb.Open() 'Open Connection
                Dim mCmd As New System.Data.SqlClient.SqlCommand(SQL, mDb)
                Dim mDr As System.Data.SqlClient.SqlDataReader
                mDr = Await mCmd.ExecuteReaderAsync()
                While Await mDr.ReadAsync
                    Dim item As New LormeTia.TableInUseInfo
                    With item
                        ' The ticket's SeatingChartID is stored as SeatingChartDetailsId, and
                        ' RefreshSeatingChartDetails later matches it against each detail's
                        ' SeatingChartId.
                        .SeatingChartDetailsId = mDr.Item("SeatingChartID")
                        .TimeDateStamp = mDr.Item("TimeDateStamp")
                        .UserId = mDr.Item("UserId")
                        .Guests = mDr.Item("Guests")
                        ' The total passes through DoubleOrDefault instead of a direct cast,
                        ' because the computed sum can come back NULL.
                        .OrderTotal = Common.DbHelpers.DoubleOrDefault(mDr.Item("OrderTotal"))
                    End With
                    returnList.Add(item)
                End While
                mCmd.Dispose()
                mDr.Close() : mDb.Close() : mDb.Dispose() 'Reader & Connection Close
            End Using
            Return returnList
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Retrieve Seating Charts Details and fills TableStatus, TimeElapsedMinutes, TimeElapsedText, Guests, GuestsText, OrderTotal and UserId
    ''' </summary>
    ''' <returns>List(Of LormeTia.SeatingChartDetail)</returns>
    Public Shared Async Function RefreshSeatingChartDetails() As Task(Of IEnumerable(Of LormeTia.SeatingChartDetail))
        Try
            ' This setting decides where the status comes from: the latest status event per table,
            ' or simply whether the table has open tickets.
            Dim tablesInUse As Boolean = Await PosExtensions.Utilities.MiscUtilities.GetBool("TableStatusEnabled", False)
            Dim seatingDetails = Await SeatingChartHelpers.TablesInUseList()
            Dim detailsList = Await SeatingChartHelpers.SeatingChartDetails()

            ' If either list query failed it returns Nothing. The ToList call or the inner loop
            ' then throws, and the catch makes the whole refresh return Nothing.
            For Each detail In detailsList.ToList
                If tablesInUse = True Then
                    ' Each table causes its own database query, so a chart with 40 tables runs 40
                    ' status lookups one after another.
                    detail.TableStatus = Await SeatingChartHelpers.GetTableStatus(detail.SeatingChartId)
                Else
                    ' Without status events, only two states are possible: OrdersTaken if any open
                    ' ticket exists, otherwise Vacant.
                    Dim isInUse = Await SeatingChartHelpers.GetTableInUse(detail.SeatingChartId)
                    detail.TableStatus = If(isInUse = True, LormeTia.Enums.TableStatus.OrdersTaken, LormeTia.Enums.TableStatus.Vacant)
                End If
                ' Elapsed time is reset first, so that a table with no matching open ticket shows
                ' 0 and empty text instead of a stale value.
                detail.TimeElapedMinutes = 0
                detail.TimeElapedText = ""
                ' When several open tickets share a table, each match overwrites the previous one,
                ' so the ticket that the reader returned last supplies the time, user, total and
                ' guests.
                For Each item In seatingDetails
                    If detail.SeatingChartId = item.SeatingChartDetailsId Then
                        ' Minutes are counted from the ticket's TimeDateStamp to the local clock.
                        ' For example, a ticket stamped 95 minutes ago gives 95, which the helper
                        ' shows as "1.6 h".
                        detail.TimeElapedMinutes = DateDiff(DateInterval.Minute, item.TimeDateStamp, Now)
                        detail.TimeElapedText = SeatingChartHelpers.TimeElapsedText(detail.TimeElapedMinutes)
                        detail.UserId = item.UserId
                        detail.OrderTotal = item.OrderTotal
                        detail.Guests = item.Guests
                        ' The label is built from the guest count, a space and the first three
                        ' characters of the fixed word.
                        detail.GuestsText = item.Guests & " " & VB.Left("GUESTS", 3)
                    End If
                Next
            Next
            Return detailsList.ToList
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        ' Nothing is returned on any failure, not an empty list.
        Return Nothing
    End Function

    ''' <summary>
    ''' It takes a number of minutes and returns the elapsed time in days, hours, or minutes
    ''' </summary>
    ''' <param name="minutes">Integer</param>
    ''' <returns>String</returns>
    Private Shared Function TimeElapsedText(minutes As Integer) As String
        Try
            Dim timeText As String
            ' From 1440 minutes (one day) upwards the value is shown in days with one decimal. For
            ' example, 2160 gives 1.5 and so "1.5 d".
            If minutes >= 1440 Then
                timeText = FormatNumber((minutes / 1440), 1) & " " & VB.Left("d", 3)
            ElseIf minutes > 60 Then
                timeText = FormatNumber((minutes / 60), 1) & " " & VB.Left("h", 3)
            Else
                ' Up to 60 minutes, the raw count is followed by an apostrophe used as a minutes
                ' mark, for example "45 '".
                timeText = minutes & " " & VB.Left("'", 3)
            End If
            ' This removes a trailing zero decimal, so that 120 minutes turns "2.0 h" into "2 h"
            ' and 1440 turns "1.0 d" into "1 d".
            timeText = VB.Replace(timeText, ".0", "")
            Return timeText
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the last used seating chart id from settings
    ''' </summary>
    ''' <returns>Integer</returns>
    Public Shared Function GetDefaultSeatingChartID() As Integer
        Try
            Dim seatingChartID As String = String.Empty
            seatingChartID = SettingsHelpers.RegistryHelpers.RegRead("SeatingChart", "DefaultRoom")
            ' Anything that is not numeric, including a missing or empty registry value, falls
            ' back to chart 1.
            If IsNumeric(seatingChartID) Then
                ' Only values from 1 to 5 are accepted, so "3" gives 3 and "7" gives 1. A value
                ' like "2.5" passes the range check and CInt rounds it to 2, using banker's
                ' rounding.
                If CDbl(seatingChartID) >= 1 And CDbl(seatingChartID) <= 5 Then
                    Return CInt(seatingChartID)
                Else
                    Return 1
                End If
            Else
                Return 1
            End If
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Sets the Defaul Seating Chart Id in settings
    ''' </summary>
    ''' <param name="seatingChartID">Integer</param>
    Public Shared Sub SetDefaultSeatingChartID(seatingChartID As Integer)
        Try
            ' The id is written without any range check. GetDefaultSeatingChartID later turns any
            ' value outside 1 to 5 back into 1.
            SettingsHelpers.RegistryHelpers.RegWrite("SeatingChart", "DefaultRoom", seatingChartID.ToString)
        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
