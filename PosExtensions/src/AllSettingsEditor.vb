' Loads settings from the database for an editor: one function returns the setting types, and four
' others each load all rows of one setting kind (boolean, numeric, string, time). Each function
' opens and disposes its own AppDBContext, so they share no state and can be called in any order.
' On any exception the error is logged and Nothing is returned, so callers must expect Nothing
' rather than an empty list.
Imports System.Data.Entity
Imports LormeTia
Imports SettingsHelpers


Public Class AllSettingsEditor
    Public Shared Async Function LocationSettingsTypes() As Task(Of IEnumerable(Of LocationSettingsType))
        Try
            Using db As New AppDBContext
                ' Types whose ParentCategoryId is 0 are left out, and the rest are sorted by
                ' SettingTypeDesc; ToListAsync runs the query before the context is disposed.
                Return Await db.LocationSettingsTypes.Where(Function(x) x.ParentCategoryId <> 0).OrderBy(Function(x) x.SettingTypeDesc).ToListAsync()

            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Async Function BooleanSettings() As Task(Of IEnumerable(Of LocationSettingsBoolean))
        Try
            Using db As New AppDBContext
                Dim iList As List(Of LocationSettingsBoolean) = Await db.BooleanSettings.ToListAsync
                For Each item In iList
                    ' Every loaded row has HelpID set to 0 before the list is returned; the
                    ' numeric, string and time loaders repeat this step.
                    item.HelpID = 0
                Next
                Return iList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Async Function NumericSettings() As Task(Of IEnumerable(Of LocationSettingsNumeric))
        Try
            Using db As New AppDBContext
                Dim iList As List(Of LocationSettingsNumeric) = Await db.NumericSettings.ToListAsync
                For Each item In iList
                    item.HelpID = 0
                Next
                Return iList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Async Function StringSettings() As Task(Of IEnumerable(Of LocationSettingsString))
        Try
            Using db As New AppDBContext
                Dim iList As List(Of LocationSettingsString) = Await db.StringSettings.ToListAsync
                For Each item In iList
                    item.HelpID = 0
                Next
                Return iList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Async Function TimeSettings() As Task(Of IEnumerable(Of LocationSettingsTime))
        Try
            Using db As New AppDBContext
                Dim iList As List(Of LocationSettingsTime) = Await db.TimeSettings.ToListAsync
                For Each item In iList
                    item.HelpID = 0
                Next
                Return iList
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
