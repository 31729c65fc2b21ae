' Loads event pricing rows sorted by event name and gives each a button label showing its signed
' currency adjustment, and saves one row by inserting or updating it. Each call opens and disposes
' its own database context, and any exception is logged and turned into an empty list or zero.
Imports LormeTia
Imports SettingsHelpers
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Data.Entity

Public Class _eventPricing

    Public Shared Async Function EventPricingList() As Task(Of IEnumerable(Of EventPricing))

        Try
            Using _db As New LormeTia.AppDBContext

                Dim _List As List(Of EventPricing) = Await _db.EventPricing.OrderBy(Function(x) x.EventName).ToListAsync

                For Each row In _List

                    ' Only the magnitude is formatted, so the sign added below always comes first;
                    ' -2.5 becomes "-" followed by the formatted 2.5.
                    Dim _amountText As String = FormatCurrency(Math.Abs(CDbl(row.AddAmount)))

                    If row.AddAmount < 0 Then
                        _amountText = "-" & _amountText
                    ElseIf row.AddAmount > 0 Then
                        _amountText = "+" & _amountText
                    End If

                    ' A zero amount gets an empty label.
                    row.ButtonText = If(row.AddAmount <> 0, row.EventName.ToString & " (" & _amountText.ToString & ")", String.Empty)

                Next

                Return _List
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "EventPricingList")
        End Try

        Return New List(Of EventPricing)

    End Function


    Public Shared Async Function UpdateEventPricing(eventPricing As EventPricing) As Task(Of Integer)

        Try
            Using _db As New LormeTia.AppDBContext

                ' An EventId of zero marks a new row to insert; any other id marks the whole
                ' entity modified, so every column is written.
                If eventPricing.EventId = 0 Then
                    _db.EventPricing.Add(eventPricing)
                Else
                    _db.Entry(eventPricing).State = EntityState.Modified
                End If

                Await _db.SaveChangesAsync()

                Return eventPricing.EventId

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UpdateEventPricing")
            ' Zero is also the id that marks a new row.
            Return 0
        End Try

    End Function


End Class
