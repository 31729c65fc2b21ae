Imports LormeTia
Imports CloudClient
Imports System.ComponentModel
Imports SettingsHelpers
Imports PosExtensions.SevenShifts
Imports CommunityToolkit.Mvvm.Messaging

#Disable Warning CS8603 ' Possible null reference return.
#Disable Warning CS8600 ' Converting null literal or possible null value to non-nullable type.
#Disable Warning CA1416 ' Validate platform compatibility

Partial Public Class Repository
    Implements INotifyPropertyChanged, IRepository


    ''' <summary>
    ''' Any exception yields 0, so callers can't tell a failure from a call that returned 0.
    ''' </summary>
    Public Async Function SqlExecute(sql As String) As Task(Of Integer) Implements IRepository.SqlExecute
        Try
            Return Await HttpClient.SQLExecute(sql)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The statement with its values as parameters: each property of parameters is the value of
    ''' the @ name of its own name (New With {.key = 5} gives @key). Any exception yields 0.
    ''' </summary>
    Public Async Function SqlExecute(sql As String, parameters As Object) As Task(Of Integer) Implements IRepository.SqlExecute
        Try
            Return Await HttpClient.SQLExecute(sql, parameters)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' On exception this returns 0, the same as a setting whose value is 0.
    ''' </summary>
    Public Async Function GetNumericSetting(settingKey As String) As Task(Of Double) Implements IRepository.GetNumericSetting
        Try
            Return Await HttpClient.NumericSetting(settingKey, 0)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Values 0, 1 and 2 stand for Hidden, Spacer and Visible in that order. Only the descriptions
    ''' are translated, not the values. Returns Nothing if any translation fails, so callers must
    ''' check for it.
    ''' </summary>
    Private Async Function GetVisibilityValueList() As Task(Of List(Of DescriptionIntegerValuePair))
        Try
            Dim ResultList As New List(Of DescriptionIntegerValuePair)

            Dim pair As New DescriptionIntegerValuePair
            pair.Description = Await TranslationService.Translate("Hidden", 0)
            pair.Value = 0
            ResultList.Add(pair)

            pair = New DescriptionIntegerValuePair
            pair.Description = Await TranslationService.Translate("Spacer", 0)
            pair.Value = 1
            ResultList.Add(pair)

            pair = New DescriptionIntegerValuePair
            pair.Description = Await TranslationService.Translate("Visible", 0)
            pair.Value = 2
            ResultList.Add(pair)

            Return ResultList

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

End Class
#Enable Warning CS8603 ' Possible null reference return.
#Enable Warning CS8600 ' Converting null literal or possible null value to non-nullable type.
#Enable Warning CA1416 ' Validate platform compatibility
