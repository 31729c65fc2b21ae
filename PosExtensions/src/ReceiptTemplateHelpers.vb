' Reads, saves, deletes and chooses receipt templates stored in the ReceiptTemplates set of
' AppDBContext. Each method opens its own short-lived context, so entities returned by one call
' are detached, and edits reach the database only when passed back to UpdateReceiptTemplate.
' Exceptions are logged through ErrorLog and turned into Nothing, 0, False or a fixed error text
' instead of being rethrown. SetDefaultReceiptTemplate leaves at most one template flagged as
' default, and GetDefaultReceiptTemplateId falls back on that flag when the requested id is not
' found.
Imports LormeTia
Imports System.Data.Entity
Imports SettingsHelpers

Public Class ReceiptTemplateHelpers
    Public Shared Async Function GetReceiptTemplates() As Task(Of IEnumerable(Of LormeTia.ReceiptTemplate))
        Try
            Using db As New AppDBContext
                Return Await db.ReceiptTemplates.OrderBy(Function(x) x.Name).ToListAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' An Id of 0 marks a new template: it is added, and after SaveChangesAsync the
    ''' database-assigned key is read back from template.Id. For a nonzero id, the stored row's
    ''' fields are overwritten, while an unknown id changes nothing and still returns the id passed
    ''' in. Returning Nothing from a Task(Of Integer) yields 0, so 0 means either null input or
    ''' failure.
    ''' </summary>
    Public Shared Async Function UpdateReceiptTemplate(template As LormeTia.ReceiptTemplate) As Task(Of Integer)
        Try
            If template Is Nothing Then Return Nothing
            Using db As New AppDBContext
                If template.Id = 0 Then
                    db.ReceiptTemplates.Add(template)
                Else
                    Dim existing = Await (db.ReceiptTemplates.FirstOrDefaultAsync(Function(x) x.Id = template.Id))
                    If existing IsNot Nothing Then
                        existing.IsDefault = template.IsDefault
                        existing.Name = template.Name
                        existing.Template = template.Template
                        existing.OrderItems = template.OrderItems
                        existing.Payments = template.Payments
                        existing.DiscountDetails = template.DiscountDetails
                        Await db.SaveChangesAsync
                    End If
                End If
                Await db.SaveChangesAsync
                Return template.Id
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' A null template throws inside the Try when its Id is read, so the call returns False. An id
    ''' with no matching row still returns True.
    ''' </summary>
    Public Shared Async Function DeleteReceiptTemplate(template As LormeTia.ReceiptTemplate) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                Dim existing = Await (db.ReceiptTemplates.FirstOrDefaultAsync(Function(x) x.Id = template.Id))
                If existing IsNot Nothing Then
                    db.ReceiptTemplates.Remove(existing)
                    Await db.SaveChangesAsync
                End If
                Return True
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads every template and sets IsDefault to True only where the Id matches. For example, ids
    ''' 1, 2 and 3 with template.Id 2 give False, True, False. An unknown id clears the flag on all
    ''' of them.
    ''' </summary>
    Public Shared Async Function SetDefaultReceiptTemplate(template As LormeTia.ReceiptTemplate) As Task(Of Boolean)
        Try
            Using db As New AppDBContext
                Dim all = Await db.ReceiptTemplates.ToListAsync
                For Each t In all
                    t.IsDefault = (t.Id = template.Id)
                Next
                Await db.SaveChangesAsync
            End Using
            Return True
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splitting on vbCrLf and appending vbCrLf after each piece returns the text with one extra
    ''' trailing CrLf, so "A" &amp; vbCrLf &amp; "B" becomes "A" &amp; vbCrLf &amp; "B" &amp;
    ''' vbCrLf. An unknown id leaves template as Nothing, so the call returns "receipt template
    ''' error".
    ''' </summary>
    Public Shared Async Function FormatReceiptFromTemplate(templateId As Integer) As Task(Of String)
        Dim txt As String
        Try
            txt = String.Empty
            Using db As New AppDBContext
                Dim template = Await db.ReceiptTemplates.FirstOrDefaultAsync(Function(x) x.Id = templateId)
                For Each line As String In template.Template.Split({vbCrLf}, StringSplitOptions.None)
                    txt &= line & vbCrLf
                Next
                Return txt
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return "receipt template error"
        End Try
    End Function
    Public Shared Async Function GetReceiptTemplate(id As Integer) As Task(Of LormeTia.ReceiptTemplate)
        Try
            Using db As New AppDBContext
                Return Await db.ReceiptTemplates.FirstOrDefaultAsync(Function(x) x.Id = id)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Tries the requested id first, then the template flagged IsDefault, then the first row the
    ''' database returns. IsNumeric on an Integer is always true, so match starts as
    ''' localTemplateId. An empty table throws on .Id and the call returns 0.
    ''' </summary>
    Public Shared Async Function GetDefaultReceiptTemplateId(localTemplateId As Integer) As Task(Of Integer)
        Try
            Using db As New AppDBContext
                Dim match = If(IsNumeric(localTemplateId), localTemplateId, 0)

                Dim allTemplates = Await db.ReceiptTemplates.Where(Function(x) x.Id = match).ToListAsync
                If allTemplates.Count = 0 Then
                    Dim defaultTemplate = Await db.ReceiptTemplates.FirstOrDefaultAsync(Function(x) x.IsDefault = True)
                    If defaultTemplate Is Nothing OrElse defaultTemplate.Id = 0 Then
                        Return (Await db.ReceiptTemplates.FirstOrDefaultAsync).Id
                    End If
                    Return defaultTemplate.Id
                End If
                ' Every row in allTemplates already has Id equal to match, so the count check
                ' returns match whenever exactly one row has that id. The loop runs only when
                ' several rows share it.
                match = If(match = 0, allTemplates.FirstOrDefault.Id, match)
                If allTemplates.Where(Function(x) x.Id = match).Count = 1 Then
                    Return match
                Else
                    For Each template In allTemplates
                        If template.IsDefault Or template.Id = localTemplateId Then
                            Return template.Id
                        End If
                    Next
                    Return allTemplates.FirstOrDefault.Id
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

End Class
