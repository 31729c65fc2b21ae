' Reads, chooses, saves and deletes price rules through Entity Framework. Each database method
' opens its own short-lived AppDBContext. Lookups filter by item id and item type.
' GetActivePriceRuleId works only in memory on the rules already held in a PriceRuleDTO: it drops
' every rule whose conditions fail for the current moment and order, then returns the one with the
' lowest Priority value. Every method logs exceptions through ErrorLog and returns Nothing, zero
' or False instead of rethrowing, so callers must check for those values.
Imports LormeTia
Imports SettingsHelpers
Imports PosExtensions.Utilities.MiscUtilities
Imports Microsoft.VisualBasic
Imports System.Data.Entity

Public Class PriceRulesHelpers
    Public Shared Async Function GetPriceRules(itemId As Integer, itemTypeId As Integer) As Task(Of IEnumerable(Of PriceRule))
        Try
            Using dbContext = New AppDBContext
                Dim result As List(Of PriceRule)
                ' An Integer compared with Nothing tests for zero, so an itemId of 0 returns every
                ' rule and ignores itemTypeId.
                If itemId = Nothing Then
                    result = Await dbContext.PriceRules.ToListAsync()
                Else
                    result = Await dbContext.PriceRules.Where(Function(x) x.ItemId = itemId AndAlso x.ItemTypeId = itemTypeId).ToListAsync()
                End If
                Return result
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Async Function GetPriceRule(itemId As Integer, itemTypeId As Integer) As Task(Of PriceRule)
        Try
            Using dbContext = New AppDBContext
                Dim result = Await dbContext.PriceRules.Where(Function(x) x.ItemId = itemId AndAlso x.ItemTypeId = itemTypeId).FirstOrDefaultAsync()
                ' When no rule is stored, a disabled, unsaved rule for the item is returned with
                ' its Id left at the default, so callers get an object to edit. Nothing from this
                ' method only signals a failure.
                If result Is Nothing Then result = New PriceRule With {.ItemId = itemId, .ItemTypeId = itemTypeId, .IsEnabled = False}
                Return result
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function GetActivePriceRuleId(dto As PriceRuleDTO) As Task(Of Integer)
        Try
            Dim activePriceRules As New List(Of PriceRule)

            ' Rules are visited in ascending Priority, and each check below skips the rule with
            ' Continue For, so a rule reaching the Add call has passed every test. On the rule, a
            ' PosStationId of 0 or an OrderTypeId of 0 or less means any station or order type.
            For Each rule In dto.PriceRules.OrderBy(Function(x) x.Priority)
                With rule
                    If .IsEnabled = False Then Continue For
                    If .PosStationId <> 0 AndAlso dto.PosStationId <> .PosStationId Then Continue For
                    If .OrderTypeId > 0 AndAlso .OrderTypeId <> dto.OrderTypeId Then Continue For
                    If .DateRestrictions AndAlso (.StartDate > Now OrElse .EndDate < Now) Then Continue For
                    If .TimeRestrictions Then
                        ' Only the time-of-day part of StartTime and EndTime is kept, so any date
                        ' stored in them is ignored.
                        Dim start As New TimeSpan(Hour(.StartTime), Minute(.StartTime), Second(.StartTime))
                        Dim [end] As New TimeSpan(Hour(.EndTime), Minute(.EndTime), Second(.EndTime))
                        If IsInTimeRange(start, [end]) = False Then Continue For
                    End If
                    If .CustomerTypeId <> dto.CustomerTypeId Then Continue For
                    ' Weekday with its default first day returns 1 for Sunday through 7 for
                    ' Saturday, so Day0 is Sunday and Day6 is Saturday. For example, a Wednesday
                    ' gives 4 and checks Day3.
                    Select Case Weekday(Now)
                        Case 1
                            If Not .Day0 Then Continue For
                        Case 2
                            If Not .Day1 Then Continue For
                        Case 3
                            If Not .Day2 Then Continue For
                        Case 4
                            If Not .Day3 Then Continue For
                        Case 5
                            If Not .Day4 Then Continue For
                        Case 6
                            If Not .Day5 Then Continue For
                        Case 7
                            If Not .Day6 Then Continue For
                    End Select
                    If .LoyaltyCardRequired And dto.LoyaltyCardId = 0 Then Continue For
                    If dto.OrderTotal < .MinimumOrderTotal Then Continue For
                    activePriceRules.Add(rule)
                End With
            Next

            ' Returning Nothing from an Integer function yields 0, so 0 means either that no rule
            ' applies or that the evaluation failed.
            If activePriceRules.Count > 0 Then
                Return activePriceRules.OrderBy(Function(x) x.Priority).FirstOrDefault.Id
            End If

            Return Nothing
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function UpdatePriceRule(priceRule As PriceRule) As Task(Of Integer)
        Try
            Using dbContext = New AppDBContext
                ' An Id of 0 is treated as a new rule and inserted. Otherwise the detached entity
                ' is attached and marked Modified, so all its columns are written.
                If priceRule.Id = Nothing Then
                    dbContext.PriceRules.Add(priceRule)
                Else
                    dbContext.Entry(priceRule).State = EntityState.Modified
                End If
                Await dbContext.SaveChangesAsync()
                Return priceRule.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function DeletePriceRule(priceRule As PriceRule) As Task(Of Boolean)
        Try
            Using dbContext = New AppDBContext
                ' Marking the detached entity Deleted attaches it by key, so only its Id needs to
                ' match a stored row.
                dbContext.Entry(priceRule).State = EntityState.Deleted
                Await dbContext.SaveChangesAsync()
                Return True
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
End Class
