' Adds the database objects for employee action logging, web descriptions and web image ids as
' part of the version check. Each method wraps its steps in a Try, logs any exception under its
' own name and does not rethrow, so the first failing statement skips the rest of that method
' only. The user action tables are created only when the MySQL compile constant is False.
Imports PosExtensions.Database.DatabaseHelpers

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    Private Async Function AddUserActionFields() As Task
        Try
#If MySQL = False Then
            ' Each table is created only when missing, so a repeated run skips creation.
            If Not Await TableExists("EmployeeActions") Then
                Await mAdo.SqlExecuteAsync("CREATE TABLE EmployeeActions(EmployeeActionId INT IDENTITY PRIMARY KEY, ActionDescription Varchar(50), ActionId Int, AuditAlert Bit)")
            End If
            If Not Await TableExists("EmployeeActionsLog") Then
                Await mAdo.SqlExecuteAsync("CREATE TABLE EmployeeActionsLog(EmployeeActionsLogId INT IDENTITY PRIMARY KEY, UserId Int, ActionId Int, TicketId Int, PosStationId Int, TimeDateStamp DateTime)")
                ' Defaults are set only on a newly created table; an existing log table is left as
                ' it is.
                Await AddIntegerFieldDefaultValue("EmployeeActionsLog", "UserId", 0)
                Await AddIntegerFieldDefaultValue("EmployeeActionsLog", "ActionId", 0)
                Await AddIntegerFieldDefaultValue("EmployeeActionsLog", "TicketId", 0)
            End If
#End If
            ' Runs on both builds, whether or not the tables were just created.
            Await CopyUserActions()
        Catch E As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(E, NameOf(AddUserActionFields))
        End Try
    End Function

    Private Async Function AddWebDescriptionFields() As Task
        Try
            Await AddVarCharField("BarMenu", "WebDescription", 255)
            Await AddVarCharField("MenuCategories", "WebDescription", 255)
            ' Runs on every call and sets every row to an empty string, whether the field is new
            ' or not.
            Await mAdo.SqlExecuteAsync("Update BarMenu Set WebDescription = ''")
            Await mAdo.SqlExecuteAsync("Update MenuCategories Set WebDescription = ''")
        Catch E As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(E, NameOf(AddWebDescriptionFields))
        End Try
    End Function

    Private Async Function AddWebImageIdField() As Task
        Try
            Await AddIntegerField("RegularMenu", "WebImageId")
            Await AddIntegerFieldDefaultValue("RegularMenu", "WebImageId", 0)
            ' Seeds each row's web image from its button image, so a row with ButtonImageId 12
            ' gets WebImageId 12; an exception here skips the BarMenu steps below.
            Await mAdo.SqlExecuteAsync("Update RegularMenu Set WebImageId = ButtonImageId")
            Await AddIntegerField("BarMenu", "WebImageId")
            Await AddIntegerFieldDefaultValue("BarMenu", "WebImageId", 0)
            Await mAdo.SqlExecuteAsync("Update BarMenu Set WebImageId = ButtonImageId")
        Catch E As Exception
            SettingsHelpers.ErrorLog.WriteErrorLog(E, NameOf(AddWebImageIdField))
        End Try
    End Function
End Class
End Namespace
