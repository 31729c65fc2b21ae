' Saves modifier, modifier group, modifier level and regular menu item records, each through its
' own short-lived AppDBContext. An id of zero means insert, and any other id means the entity is
' attached as modified. Each save method returns the entity's id read after saving, or 0 after
' logging any exception. A helper gives order lines and their modifiers fresh shared GUIDs with
' zeroed ids and inventory quantities. A lookup returns a modifier level's button caption, with
' fixed error text as the fallback.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.InventoryModule

Partial Public Class OrderEntry

    ''' <summary>
    ''' A zero OptionalId adds the entity; any other id attaches it as Modified, so all its columns
    ''' are written. The id is read after SaveChangesAsync, so an insert returns whatever key the
    ''' save assigned. A failure returns 0, which a caller cannot tell apart from an unsaved new
    ''' record.
    ''' </summary>
    Public Shared Async Function UpdateModifier(modifierItem As _Optional) As Task(Of Integer)
        Try
            Using dbase As New AppDBContext
                If modifierItem.OptionalId = 0 Then
                    dbase.Optionals.Add(modifierItem)
                Else
                    dbase.Entry(modifierItem).State = EntityState.Modified
                End If
                Await dbase.SaveChangesAsync
                Return modifierItem.OptionalId
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Follows the same insert-or-update rule and return value as UpdateModifier, keyed on
    ''' OptionalGroupId.
    ''' </summary>
    Public Shared Async Function UpdateModifierGroup(modifierGroup As OptionalGroup) As Task(Of Integer)
        Try
            Using dbase As New AppDBContext
                If modifierGroup.OptionalGroupId = 0 Then
                    dbase.OptionalGroups.Add(modifierGroup)
                Else
                    dbase.Entry(modifierGroup).State = EntityState.Modified
                End If
                Await dbase.SaveChangesAsync
                Return modifierGroup.OptionalGroupId
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Follows the same insert-or-update rule and return value, keyed on OptionalLevelId.
    ''' </summary>
    Public Shared Async Function UpdateModifierLevel(modifierLevel As OptionalLevel) As Task(Of Integer)
        Try
            Using dbase As New AppDBContext
                If modifierLevel.OptionalLevelId = 0 Then
                    dbase.OptionalLevels.Add(modifierLevel)
                Else
                    dbase.Entry(modifierLevel).State = EntityState.Modified
                End If
                Await dbase.SaveChangesAsync
                Return modifierLevel.OptionalLevelId
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    Public Shared Async Function UpdateRegularMenuItem(regularMenuItem As RegularMenu) As Task(Of Integer)
        Try

            ' An empty name skips saving and returns the current id, which is 0 for a new item. A
            ' Nothing name throws here and is logged, returning 0.
            If regularMenuItem.ItemName.Length = 0 Then
                Return regularMenuItem.RegularItemId
            End If

            Using dbase As New AppDBContext
                If regularMenuItem.RegularItemId = 0 Then
                    dbase.RegularMenuItems.Add(regularMenuItem)
                Else
                    dbase.Entry(regularMenuItem).State = EntityState.Modified
                End If
                Await dbase.SaveChangesAsync
                Return regularMenuItem.RegularItemId
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Each line and its modifiers get one shared new GUID, with TicketDetailsId and
    ''' InventoryAddedQty set to zero. Returns False if any step throws, and items handled before
    ''' the failure stay changed.
    ''' </summary>
    Private Shared Async Function ResetGuidsAndInventoryX(orderDetails As List(Of TicketDetail)) As Task(Of Boolean)
        Try
            For Each orderItem As TicketDetail In orderDetails
                Dim newGuid As String = Guid.NewGuid.ToString
                orderItem.OrderItemGuid = newGuid
                orderItem.TicketDetailsId = 0
                orderItem.InventoryAddedQty = 0
                ' TicketId.Value throws when TicketId is Nothing, which ends the loop through the
                ' catch.
                Await InventoryHelpers.ReturnItemsToInventory(orderItem.TicketDetailsId, True, orderItem.TicketId.Value)
                For Each modifier As TicketDetail In orderItem.Modifiers
                    modifier.OrderItemGuid = newGuid
                    modifier.TicketDetailsId = 0
                    modifier.InventoryAddedQty = 0
                    Await InventoryHelpers.ReturnItemsToInventory(modifier.TicketDetailsId, True, orderItem.TicketId.Value)
                Next
            Next
            Return True
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Shared Async Function GetModifierLevelName(optionalLevelId As Integer) As Task(Of String)
        Try
            Using dbase As New AppDBContext
                ' When no level matches, DefaultIfEmpty supplies the error caption instead of
                ' Nothing, so both a missing row and an exception yield the same text.
                Return Await dbase.OptionalLevels.Where(Function(x) x.OptionalLevelId = optionalLevelId).Select(Function(x) x.ButtonCaption).DefaultIfEmpty("modifier level name error").FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            Call ErrorLog.WriteErrorLog(ex)
            Return "modifier level name error"
        End Try
    End Function

End Class
