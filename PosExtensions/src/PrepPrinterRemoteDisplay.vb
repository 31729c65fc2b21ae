' Writes one menu item to the remote display log, or marks the latest matching entry as deleted
' when RemovedItemsOnly is set. Inputs are normalized first: send time, customer name, phone and
' item name. A single SQL statement is then built and awaited. In call-center mode, every row's Id
' is afterwards set to its RemoteDisplayLogId. Exceptions are logged, not rethrown, so the
' returned task still completes normally.
Imports Microsoft.VisualBasic

Public Class PrepPrinterRemoteDisplay
    Public Shared Async Function RemoteDisplayMenuItem(Quantity As Integer, ItemName As String, IsOptional As Boolean, RemoteDisplayId As Integer,
                                TicketId As Integer, OrderInstruction As String, OrderTypeId As Integer,
        GuestId As Integer, ItemId As Integer, ItemTypeId As Integer, TicketDetailsId As Integer,
        Price As Double, CustomerName As String, PhoneNumber As String, TimeDateStamp As DateTime,
        IsDelayOrder As Boolean, DelayOrderDateTime As DateTime, IsRecallOrder As Boolean,
                                        RemovedItemsOnly As Boolean, UserId As Integer) As Task
        Try
            Dim ssql As String = String.Empty
            Dim SendDateTime As DateTime

            SendDateTime = Now()
            ' Delayed orders carry their scheduled time instead of the current time.
            If IsDelayOrder Then
                SendDateTime = DelayOrderDateTime
            Else
                SendDateTime = Now()
            End If

            ' A blank or missing name is stored as "-". For a call-center order, "-" is then
            ' followed by " / " and the user's full name.
            CustomerName = If(Len(Trim(CustomerName)) > 0, Trim(CustomerName), "-")
            If OrderTypeId = OrderType.Call_Center Then
                Dim sResult = Trim(CustomerName) & " / " & Await Utilities.MiscUtilities.UserFullName(UserId)
                CustomerName = sResult
            End If

            PhoneNumber = If(Len(PhoneNumber) > 0, PhoneNumber, "-")

            ' Control characters 0 to 31 are removed before truncation, so they do not count
            ' toward the 30-character limit.
            For x = 0 To 31
                ItemName = ItemName.Replace(ChrW(x), String.Empty)
            Next

            ItemName = Left(Trim(ItemName), 30)
            ' The recall prefix is added after truncation, so a stored name can reach 33
            ' characters.
            If IsRecallOrder Then
                ItemName = "+*+" & ItemName
            End If

            If Not RemovedItemsOnly Then
                ssql = "Insert Into RemoteDisplayLog (RemoteDisplayId, TicketId, isOptional, Quantity, ItemName, Price, isBumped, OrderTypeId, "
                ssql = ssql & "GuestId, ItemId, ItemTypeId, TicketDetailsId, CustomerName, PhoneNumber, SendDateTime, OrderInstruction) Values("
                ' Converting True to Integer gives -1, which Math.Abs turns into 1. False stays 0.
                ssql = ssql & RemoteDisplayId & ", " & TicketId & ", " & Math.Abs(CType(IsOptional, Integer)) & ", " & Quantity & ", " & "N'" & EscapeSql(ItemName) & "', "
                ' The row always starts with isBumped set to 0.
                ssql = ssql & Str(Price) & ", " & "0" & ", " & OrderTypeId & ", " & GuestId & ", " & ItemId & ", " & ItemTypeId & ", "
                ' Text is cut to 20 characters before escaping, so doubled quotes can make the SQL
                ' literal longer than 20 characters.
                ssql += TicketDetailsId & ", " & "'" & EscapeSql(Left(CustomerName, 20)) & "', " & "'" & EscapeSql(Left(PhoneNumber, 20)) & "', " & Utilities.MiscUtilities.MakeUSDate(SendDateTime) & ", " & "N'" & EscapeSql(Left(OrderInstruction, 20)) & "')"

            Else
                ' Only the newest undeleted row matching every field is flagged. If no row
                ' matches, the subquery yields NULL and no row changes.
                ssql = "Update RemoteDisplayLog Set IsDeleted = 1 Where RemoteDisplayLogId ="
                ssql = ssql & " (Select Top 1 RemoteDisplayLogId From RemoteDisplayLog Where Quantity = " & Quantity
                ssql = ssql & " And (" & "ItemName = '" & EscapeSql(ItemName) & "'"
                ' The name may match either with or without the recall prefix, so rows logged
                ' either way are found.
                ssql = ssql & " Or ItemName = '" & EscapeSql(Replace(ItemName, "+*+", String.Empty)) & "')"
                ssql = ssql & " And RemoteDisplayId = " & RemoteDisplayId
                ssql = ssql & " And TicketId = " & TicketId
                ssql = ssql & " And OrderTypeId = " & OrderTypeId
                ssql = ssql & " And GuestId = " & GuestId
                ssql = ssql & " And ItemId = " & ItemId
                ssql = ssql & " And ItemTypeId = " & ItemTypeId
                ssql = ssql & " And Price = " & Str(Price)
                ssql = ssql & " And IsDeleted = 0"
                ssql = ssql & " Order By RemoteDisplayLogId Desc )"
            End If

            Await mAdo.SqlExecuteAsync(ssql)

            'If in callcenter, prevent LogId from updating to Max of RemoteDisplayId
            If SettingsHelpers.StartupParameters.IsCallCenter() Then
                ' Without a Where clause, this touches every row in the table.
                ssql = "Update RemoteDisplayLog Set Id = RemoteDisplayLogId"
                Await mAdo.SqlExecuteAsync(ssql)
            End If

        Catch ex As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(ex, "RemoteDisplayMenuItem")
        End Try
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value stays inside its SQL literal. Nothing becomes an empty
    ''' string.
    ''' </summary>
    Private Shared Function EscapeSql(value As String) As String
        Return If(value, String.Empty).Replace("'", "''")
    End Function
End Class
