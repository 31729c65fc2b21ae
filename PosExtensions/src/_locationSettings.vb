' Provides location settings in three ways: a catalogue of every setting with its shipped default,
' read from five pipe-delimited text files embedded in the assembly; single typed values looked up
' by key through the AppDBContext entity model; and per-category lists for editors and property
' grids, read with SQL that joins LocationSettingsTypes to one typed table. Values live in
' separate tables and files per data type (boolean, numeric, string, time, date), so every reader
' first picks one type. Failures are absorbed rather than thrown: most methods log the exception,
' the key lookups and category lists also call LocationSettingsUpdate.DoLocationSettingsCheck, and
' each returns Nothing or a fixed fallback.
Imports System.IO
Imports System.Reflection
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Data.Entity
Imports LormeTia
Imports LormeTia.Enums
Imports Microsoft.VisualBasic
Imports PosExtensions.Common
Imports PosExtensions.Database
Imports SettingsHelpers

''' <summary>
''' Holds only Shared functions and no fields, so nothing is kept between calls; each database
''' method opens and disposes its own connection or context.
''' </summary>
Public Class _locationSettings
#Region " List All Settings "
    ''' <summary>
    ''' Builds the full catalogue of settings from the embedded resource files in a fixed order:
    ''' boolean, string, numeric, time, date. A bad line in the first three files aborts the whole
    ''' call, while bad time or date lines are only dropped.
    ''' </summary>
    Public Shared Function ListAllSettings() As IEnumerable(Of LocationSettingsInfo)
        Try
            Dim Settings As List(Of LocationSettingsInfo) = New List(Of LocationSettingsInfo)
            ' Resources are found by their full manifest name in this assembly. If a name is not
            ' found, the stream is Nothing, the StreamReader constructor throws, and the outer
            ' Catch makes the whole method return Nothing.
            Dim asm As Assembly = Assembly.GetExecutingAssembly()
            Dim ResourceFile As String
            'Boolean Types
            ResourceFile = "PosExtensions.LocationSettingsBoolean.txt"
            Using x As Stream = asm.GetManifestResourceStream(ResourceFile)
                Dim reader As New StreamReader(x)
                ' Peek returns -1 only at end of stream, so every line is read, blank ones
                ' included. A blank line splits into a single field, so so(4) throws and ends the
                ' call through the outer Catch.
                Do While reader.Peek >= 0
                    ' Boolean layout is ID|Name|Category|Value|Description|HelpID. For example,
                    ' "12|Name|3|True|Text|7" gives SettingID 12, CategoryID 3, BooleanValue True
                    ' and HelpID 7. Every line needs at least six fields.
                    Dim so() As String = Strings.Split(reader.ReadLine, "|")
                    Dim setting As New LocationSettingsInfo
                    setting.SettingID = so(0)
                    setting.Name = so(1)
                    setting.Description = so(4)
                    setting.SettingType = eLocationSettingDataType._boolean
                    setting.CategoryID = so(2)
                    setting.BooleanValue = so(3)
                    setting.HelpID = so(5)
                    Settings.Add(setting)
                Loop
                reader.Close()
            End Using
            'String Types
            ResourceFile = "PosExtensions.LocationSettingsStrings.txt"
            Using x As Stream = asm.GetManifestResourceStream(ResourceFile)
                Dim reader As New StreamReader(x)
                Do While reader.Peek >= 0
                    ' The string file uses a different column order from the boolean file:
                    ' ID|Name|Value|Category|Description|HelpID, so the value is field 2 and the
                    ' category is field 3.
                    Dim so() As String = Strings.Split(reader.ReadLine, "|")
                    Dim setting As New LocationSettingsInfo
                    setting.SettingID = so(0)
                    setting.Name = so(1)
                    setting.Description = so(4)
                    setting.SettingType = eLocationSettingDataType._string
                    setting.CategoryID = so(3)
                    setting.StringValue = so(2)
                    setting.HelpID = so(5)
                    Settings.Add(setting)
                Loop
                reader.Close()
            End Using

            'Numeric Types
            ResourceFile = "PosExtensions.LocationSettingsNumeric.txt"
            Using x As Stream = asm.GetManifestResourceStream(ResourceFile)
                Dim reader As New StreamReader(x)
                Do While reader.Peek >= 0
                    ' The numeric file uses the same column order as the boolean file:
                    ' ID|Name|Category|Value|Description|HelpID.
                    Dim so() As String = Strings.Split(reader.ReadLine, "|")
                    Dim setting As New LocationSettingsInfo
                    setting.SettingID = so(0)
                    setting.Name = so(1)
                    setting.Description = so(4)
                    setting.SettingType = eLocationSettingDataType._numeric
                    setting.CategoryID = so(2)
                    setting.NumericValue = so(3)
                    setting.HelpID = so(5)
                    Settings.Add(setting)
                Loop
                reader.Close()
            End Using

            'Time Types
            ResourceFile = "PosExtensions.LocationSettingsTime.txt"
            Using x As Stream = asm.GetManifestResourceStream(ResourceFile)
                Dim reader As New StreamReader(x)
                Do While reader.Peek >= 0
                    ' The time file puts the value third:
                    ' ID|Name|Value|Description|Category|HelpID. Each line has its own Try, so a
                    ' short line is dropped instead of ending the call.
                    Dim so() As String = Strings.Split(reader.ReadLine, "|")
                    Try
                        ' Lines whose value field IsDate rejects are skipped silently, so only
                        ' parsable times reach the list.
                        If IsDate(so(2)) Then
                            Dim setting As New LocationSettingsInfo
                            setting.SettingID = so(0)
                            setting.Name = so(1)
                            setting.Description = so(3)
                            ' Time settings are tagged _time, while the date file uses
                            ' _date.
                            setting.SettingType = eLocationSettingDataType._time
                            setting.CategoryID = so(4)
                            setting.TimeValue = CDate(so(2))
                            setting.HelpID = so(5)
                            Settings.Add(setting)
                        End If
                    Catch ex As Exception
                    End Try
                Loop
                reader.Close()
            End Using

            'Date Types
            ResourceFile = "PosExtensions.LocationSettingsDate.txt"
            Using x As Stream = asm.GetManifestResourceStream(ResourceFile)
                Dim reader As New StreamReader(x)
                Do While reader.Peek >= 0
                    ' The date file shares the time file's column order. There is no IsDate check
                    ' here; when CDate fails, the inner Catch drops just that row.
                    Dim so() As String = Strings.Split(reader.ReadLine, "|")
                    Try
                        Dim setting As New LocationSettingsInfo
                        setting.SettingID = so(0)
                        setting.Name = so(1)
                        setting.Description = so(3)
                        setting.SettingType = eLocationSettingDataType._date
                        setting.CategoryID = so(4)
                        setting.DateValue = CDate(so(2))
                        setting.HelpID = so(5)
                        Settings.Add(setting)
                    Catch ex As Exception
                    End Try
                Loop
                reader.Close()
            End Using
            ' The result is grouped by type in the order the files are read, and keeps file order
            ' inside each group.
            Return Settings

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing, not an empty list, is what callers get on any failure outside the per-line
            ' handlers of the time and date files.
            Return Nothing
        End Try
    End Function
#End Region
#Region " GetPropertyGridSettings "
    ''' <summary>
    ''' Reads every setting of one data type whose type row belongs to parentCategoryId. The rows
    ''' come back as SettingInfoDTO items, ordered by SettingKey and then by type ID, for display in
    ''' a property grid.
    ''' </summary>
    Public Shared Async Function GetPropertyGridSettings(parentCategoryId As eLocationSettingCategory, dataType As eLocationSettingDataType) As Task(Of IEnumerable(Of SettingInfoDTO))
        Try

            Dim Sql As String = ""
            Dim Settings = New List(Of SettingInfoDTO)
            ' Fallback used when a row's SettingValue is DBNull. It is typed per case: False, 0,
            ' "-" or the current date and time.
            Dim ValueString As Object = ""
            ' Only four types are handled. For _date or any other value, Sql stays empty, so
            ' executing the command throws, and the Catch logs the error and returns Nothing.
            Select Case dataType
                Case eLocationSettingDataType._boolean
                    ValueString = False
                    Sql = "Select LocationSettingsTypes.SettingTypeDesc, LocationSettingsBoolean.*, LocationSettingsBoolean.LocationSettingsTypeId "
                    Sql &= "FROM LocationSettingsTypes INNER JOIN LocationSettingsBoolean On LocationSettingsTypes.LocationSettingsTypeId = "
                    Sql &= "LocationSettingsBoolean.LocationSettingsTypeId Where (((LocationSettingsTypes.ParentCategoryId) = " & parentCategoryId & ")) "
                    Sql &= "ORDER BY LocationSettingsBoolean.SettingKey, LocationSettingsBoolean.LocationSettingsTypeId; "
                Case eLocationSettingDataType._numeric
                    ValueString = 0
                    Sql = "SELECT LocationSettingsTypes.SettingTypeDesc, LocationSettingsNumeric.*, LocationSettingsNumeric.LocationSettingsTypeId "
                    Sql &= "FROM LocationSettingsTypes INNER JOIN LocationSettingsNumeric ON LocationSettingsTypes.LocationSettingsTypeId = "
                    Sql &= "LocationSettingsNumeric.LocationSettingsTypeId Where (((LocationSettingsTypes.ParentCategoryId) = " & parentCategoryId & ")) "
                    Sql &= "ORDER BY LocationSettingsNumeric.SettingKey, LocationSettingsNumeric.LocationSettingsTypeId; "
                Case eLocationSettingDataType._string
                    ValueString = "-"
                    Sql = "SELECT LocationSettingsTypes.SettingTypeDesc, LocationSettingsStrings.*, LocationSettingsStrings.LocationSettingsTypeId "
                    Sql &= "FROM LocationSettingsTypes INNER JOIN LocationSettingsStrings ON LocationSettingsTypes.LocationSettingsTypeId = "
                    Sql &= "LocationSettingsStrings.LocationSettingsTypeId Where (((LocationSettingsTypes.ParentCategoryId) = " & parentCategoryId & ")) "
                    Sql &= "ORDER BY LocationSettingsStrings.SettingKey, LocationSettingsStrings.LocationSettingsTypeId; "
                Case eLocationSettingDataType._time
                    ValueString = Now
                    Sql = "Select LocationSettingsTypes.SettingTypeDesc, LocationSettingsTime.*, LocationSettingsTime.LocationSettingsTypeId "
                    Sql &= "FROM LocationSettingsTypes INNER JOIN LocationSettingsTime On LocationSettingsTypes.LocationSettingsTypeId = "
                    Sql &= "LocationSettingsTime.LocationSettingsTypeId Where (((LocationSettingsTypes.ParentCategoryId) = " & parentCategoryId & ")) "
                    Sql &= "ORDER BY LocationSettingsTime.SettingKey, LocationSettingsTime.LocationSettingsTypeId; "
            End Select
            Using thisConnection As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                thisConnection.Open()
                Using thisCommand = New SqlClient.SqlCommand(Sql, thisConnection)
                    Dim rs = Await thisCommand.ExecuteReaderAsync
                    While Await rs.ReadAsync
                        ' Each column falls back separately when null: SettingId becomes 0,
                        ' SettingKey, Description and SettingTypeDescription become "-", and
                        ' SettingValue becomes ValueString. A row with a null SettingKey still
                        ' gets a row in the grid.
                        Dim ss As New SettingInfoDTO With {.SettingId = If(Not DbHelpers.IsDBNullStd(rs.Item("SettingId")), rs.Item("SettingId"), 0), .SettingKey = If(Not DbHelpers.IsDBNullStd(rs.Item("SettingKey")), rs.Item("SettingKey"), "-"), .Description = If(Not DbHelpers.IsDBNullStd(rs.Item("Description")), rs.Item("Description"), "-"), .SettingTypeDescription = If(Not DbHelpers.IsDBNullStd(rs.Item("SettingTypeDesc")), rs.Item("SettingTypeDesc"), "-"), .SettingValue = If(Not DbHelpers.IsDBNullStd(rs.Item("SettingValue")), rs.Item("SettingValue"), ValueString)}
                        Settings.Add(ss)
                    End While
                    rs.Close()
                End Using
            End Using
            Return Settings
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
#End Region
#Region " NumericSetting "
    ''' <summary>
    ''' DefaultIfEmpty(defaultValue) followed by FirstOrDefaultAsync returns the first matching
    ''' SettingValue, or defaultValue when no row has that key. The query sets no order, so among
    ''' duplicate keys the database picks the row.
    ''' </summary>
    Public Shared Async Function NumericSetting(settingKey As String, Optional defaultValue As Double = 0) As Task(Of Double)
        Try
            Using ctx As New AppDBContext
                Return Await (From x In ctx.NumericSettings Where x.SettingKey = settingKey Select x.SettingValue).DefaultIfEmpty(defaultValue).FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' After a failed read, the settings check is run before returning. The caller's
            ' defaultValue is not used on this path; the result is always 0.
            LocationSettingsUpdate.DoLocationSettingsCheck()
            Return 0
        End Try
    End Function
#End Region
#Region " BooleanSetting "
    Public Shared Async Function BooleanSetting(settingKey As String, Optional defaultValue As Boolean = False) As Task(Of Boolean)
        Try
            Using ctx As New AppDBContext
                ' Same lookup pattern as NumericSetting. A missing key gives defaultValue, but a
                ' failed query gives False whatever default was passed.
                Return Await (From x In ctx.BooleanSettings Where x.SettingKey = settingKey Select x.SettingValue).DefaultIfEmpty(defaultValue).FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            LocationSettingsUpdate.DoLocationSettingsCheck()
            Return False
        End Try
    End Function
#End Region
#Region " StringSetting "
    Public Shared Async Function StringSetting(settingKey As String, Optional defaultValue As String = "") As Task(Of String)
        Try
            Using ctx As New AppDBContext
                ' A missing key gives defaultValue, while an exception gives String.Empty, so a
                ' caller cannot tell a failure from a stored empty string.
                Return Await (From x In ctx.StringSettings Where x.SettingKey = settingKey Select x.SettingValue).DefaultIfEmpty(defaultValue).FirstOrDefaultAsync
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            LocationSettingsUpdate.DoLocationSettingsCheck()
            Return String.Empty
        End Try
    End Function
#End Region
#Region " DateSetting "
    ''' <summary>
    ''' Takes no default argument. When the key is missing, the current time of day is used instead,
    ''' and the value is returned as its ToString text rather than as a time value.
    ''' </summary>
    Public Shared Async Function TimeSetting(settingKey As String) As Task(Of String)
        Try
            Using ctx As New AppDBContext
                Dim xSetting = Await (From x In ctx.TimeSettings Where x.SettingKey = settingKey Select x.SettingValue).DefaultIfEmpty(Now.TimeOfDay).FirstOrDefaultAsync
                Return xSetting.ToString
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            LocationSettingsUpdate.DoLocationSettingsCheck()
            ' On failure, the current date and time is turned into text by the implicit conversion
            ' to the String return type, so the format differs from the success path.
            Return Now
        End Try
    End Function
#End Region
#Region " StringSettingsByCategoryId "
    ''' <summary>
    ''' Loads the string settings of one category for an editor, sorted by type ID and then key,
    ''' which is the opposite order to GetPropertyGridSettings.
    ''' </summary>
    Public Shared Async Function StringSettingsByCategoryId(categoryId As Integer) As Task(Of IEnumerable(Of StringSettingEditorInfo))
        Try
            Dim thisStringSettingsList = New List(Of StringSettingEditorInfo)
            Dim Sql = "Select LocationSettingsTypes.SettingTypeDesc, LocationSettingsStrings.*, LocationSettingsStrings.LocationSettingsTypeId "
            Sql &= "FROM LocationSettingsTypes INNER JOIN LocationSettingsStrings On LocationSettingsTypes.LocationSettingsTypeId = "
            Sql &= "LocationSettingsStrings.LocationSettingsTypeId Where (((LocationSettingsTypes.ParentCategoryId) = " & categoryId & ")) "
            Sql &= "ORDER BY LocationSettingsStrings.LocationSettingsTypeId, LocationSettingsStrings.SettingKey "
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd = New SqlClient.SqlCommand(Sql, cn)
                Dim rs = Await cmd.ExecuteReaderAsync()
                While Await rs.ReadAsync
                    ' Only SettingValue is guarded against DBNull here, and it becomes
                    ' String.Empty. The other columns are assigned exactly as read.
                    Dim xItem As New StringSettingEditorInfo With {.SettingTypeDesc = rs.Item("SettingTypeDesc"), .SettingKey = rs.Item("SettingKey"), .SettingValue = If(Not DbHelpers.IsDBNullStd(rs.Item("SettingValue")), rs.Item("SettingValue"), String.Empty), .SettingId = rs.Item("SettingId"), .Description = rs.Item("Description")}
                    thisStringSettingsList.Add(xItem)
                End While
                cmd.Dispose()
                rs.Close()
                cn.Close()
                cn.Dispose()
            End Using
            Return thisStringSettingsList
        Catch ex As Exception
            ' Unlike the methods above, this Catch writes nothing to the error log. It only runs
            ' the settings check and returns Nothing.
            LocationSettingsUpdate.DoLocationSettingsCheck()
            Return Nothing
        End Try
    End Function
#End Region
#Region " BooleanSettingsByCategoryId "
    ''' <summary>
    ''' Same query shape and ordering as StringSettingsByCategoryId, against the boolean table.
    ''' </summary>
    Public Shared Async Function BooleanSettingsByCategoryId(categoryId As Integer) As Task(Of IEnumerable(Of BooleanSettingEditorInfo))
        Try
            Dim thisBooleanSettingsList = New List(Of BooleanSettingEditorInfo)
            Dim Sql = "Select LocationSettingsTypes.SettingTypeDesc, LocationSettingsBoolean.*, LocationSettingsBoolean.LocationSettingsTypeId "
            Sql &= "FROM LocationSettingsTypes INNER JOIN LocationSettingsBoolean On LocationSettingsTypes.LocationSettingsTypeId = "
            Sql &= "LocationSettingsBoolean.LocationSettingsTypeId Where (((LocationSettingsTypes.ParentCategoryId) = " & categoryId & ")) "
            Sql &= "ORDER BY LocationSettingsBoolean.LocationSettingsTypeId, LocationSettingsBoolean.SettingKey "
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd = New SqlClient.SqlCommand(Sql, cn)
                Dim rs = Await cmd.ExecuteReaderAsync()
                While Await rs.ReadAsync
                    ' No DBNull substitution is made here. A value that cannot be assigned throws,
                    ' and the Catch then makes the whole list Nothing.
                    Dim xItem As New BooleanSettingEditorInfo With {.SettingTypeDesc = rs.Item("SettingTypeDesc"), .SettingKey = rs.Item("SettingKey"), .SettingValue = rs.Item("SettingValue"), .SettingId = rs.Item("SettingId"), .Description = rs.Item("Description")}
                    thisBooleanSettingsList.Add(xItem)
                End While
                cmd.Dispose()
                rs.Close()
                cn.Close()
                cn.Dispose()
            End Using
            Return thisBooleanSettingsList
        Catch ex As Exception
            LocationSettingsUpdate.DoLocationSettingsCheck()
            Return Nothing
        End Try
    End Function
#End Region
#Region " NumericSettingsByCategoryId "
    ''' <summary>
    ''' Numeric counterpart of the category readers. It returns Nothing, after running the settings
    ''' check, if the query or any row assignment fails.
    ''' </summary>
    Public Shared Async Function NumericSettingsByCategoryId(categoryId As Integer) As Task(Of IEnumerable(Of NumericSettingEditorInfo))
        Try
            Dim thisNumericSettingsList = New List(Of NumericSettingEditorInfo)
            Dim Sql = "SELECT LocationSettingsTypes.SettingTypeDesc, LocationSettingsNumeric.*, LocationSettingsNumeric.LocationSettingsTypeId "
            Sql &= "FROM LocationSettingsTypes INNER JOIN LocationSettingsNumeric ON LocationSettingsTypes.LocationSettingsTypeId = "
            Sql &= "LocationSettingsNumeric.LocationSettingsTypeId Where (((LocationSettingsTypes.ParentCategoryId) = " & categoryId & ")) "
            Sql &= "ORDER BY LocationSettingsNumeric.LocationSettingsTypeId, LocationSettingsNumeric.SettingKey "
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd = New SqlClient.SqlCommand(Sql, cn)
                Dim rs = Await cmd.ExecuteReaderAsync()
                While Await rs.ReadAsync
                    Dim xItem As New NumericSettingEditorInfo With {.SettingTypeDesc = rs.Item("SettingTypeDesc"), .SettingKey = rs.Item("SettingKey"), .SettingValue = rs.Item("SettingValue"), .SettingId = rs.Item("SettingId"), .Description = rs.Item("Description")}
                    thisNumericSettingsList.Add(xItem)
                End While
                cmd.Dispose()
                rs.Close()
                cn.Close()
                cn.Dispose()
            End Using
            Return thisNumericSettingsList
        Catch ex As Exception
            LocationSettingsUpdate.DoLocationSettingsCheck()
            Return Nothing
        End Try
    End Function
#End Region
#Region " TimeSettingsByCategoryId "
    ''' <summary>
    ''' Time counterpart of the category readers. SettingValue is passed through as read from the
    ''' time table, with no conversion or null handling.
    ''' </summary>
    Public Shared Async Function TimeSettingsByCategoryId(categoryId As Integer) As Task(Of IEnumerable(Of TimeSettingEditorInfo))
        Try
            Dim thisTimeSettingsList = New List(Of TimeSettingEditorInfo)
            Dim Sql = "Select LocationSettingsTypes.SettingTypeDesc, LocationSettingsTime.*, LocationSettingsTime.LocationSettingsTypeId "
            Sql &= "FROM LocationSettingsTypes INNER JOIN LocationSettingsTime On LocationSettingsTypes.LocationSettingsTypeId = "
            Sql &= "LocationSettingsTime.LocationSettingsTypeId Where (((LocationSettingsTypes.ParentCategoryId) = " & categoryId & ")) "
            Sql &= "ORDER BY LocationSettingsTime.LocationSettingsTypeId, LocationSettingsTime.SettingKey "
            Using cn As New SqlClient.SqlConnection(ConnectionString.ConnString(False))
                cn.Open()
                Dim cmd = New SqlClient.SqlCommand(Sql, cn)
                Dim rs = Await cmd.ExecuteReaderAsync()
                While Await rs.ReadAsync
                    Dim xItem As New TimeSettingEditorInfo With {.SettingTypeDesc = rs.Item("SettingTypeDesc"), .SettingKey = rs.Item("SettingKey"), .SettingValue = rs.Item("SettingValue"), .SettingId = rs.Item("SettingId"), .Description = rs.Item("Description")}
                    thisTimeSettingsList.Add(xItem)
                End While
                cmd.Dispose()
                rs.Close()
                cn.Close()
                cn.Dispose()
            End Using
            Return thisTimeSettingsList
        Catch ex As Exception
            LocationSettingsUpdate.DoLocationSettingsCheck()
            Return Nothing
        End Try

    End Function
#End Region

End Class
