' Builds two web-order lookup tables, WebOrderReadyTime and WebOrderStatus, as steps of the
' partial DatabaseVersionCheck class. Each step first asks TableExists whether its table is there,
' and does nothing if it is. Otherwise it creates the table through mAdo, sets column defaults
' with AddIntegerFieldDefaultValue, and inserts a fixed list of rows. Both steps run their
' statements one at a time with Await. Any failure is written to ErrorLog and not thrown to the
' caller.
Imports System.Data.SqlClient
Imports Ported.PosControls.SQL_Object
Imports PosExtensions.DataFunctions
Imports SettingsHelpers
Imports PosExtensions.Database.DataFunctions

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

    ''' <summary>
    ''' Creates WebOrderReadyTime with an identity key, a description, a minute offset and a button
    ''' position, then seeds seven rows. Only a missing table gets this work, so changing the seed
    ''' rows here has no effect on databases that already have the table.
    ''' </summary>
    Private Async Function AddWebOrderReadyTimeTable() As Task
        Try
            If Await TableExists("WebOrderReadyTime") = False Then
                Await mAdo.SqlExecuteAsync("CREATE TABLE WebOrderReadyTime(WebOrderReadyTimeId INT IDENTITY PRIMARY KEY, " &
                              " WebOrderReadyTimeDesc nVarchar(50), MinutesOffset Int, ButtonPosition Int)")
                ' Defaults are added after CREATE TABLE because they name columns of the new
                ' table. The inserts below fill every column, so these defaults only apply to rows
                ' added later that leave those columns out.
                Await AddIntegerFieldDefaultValue("WebOrderReadyTime", "ButtonPosition", 1)
                Await AddIntegerFieldDefaultValue("WebOrderReadyTime", "MinutesOffset", 0)
                ' The seed rows get ButtonPosition 1 through 7 in the order they are inserted.
                ' MinutesOffset holds whole minutes, so '1 Hour' stores 60, while 'Complete',
                ' 'Ready Now' and 'TBD' all store 0.
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderReadyTime " &
                                           "(WebOrderReadyTimeDesc, MinutesOffset, ButtonPosition) " &
                                           "Values ('Complete', 0, 1)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderReadyTime " &
                                           "(WebOrderReadyTimeDesc, MinutesOffset, ButtonPosition) " &
                                           "Values ('10 Minutes', 10, 2)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderReadyTime " &
                                           "(WebOrderReadyTimeDesc, MinutesOffset, ButtonPosition) " &
                                           "Values ('20 Minutes', 20, 3)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderReadyTime " &
                                           "(WebOrderReadyTimeDesc, MinutesOffset, ButtonPosition) " &
                                           "Values ('30 Minutes', 30, 4)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderReadyTime " &
                                           "(WebOrderReadyTimeDesc, MinutesOffset, ButtonPosition) " &
                                           "Values ('1 Hour', 60, 5)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderReadyTime " &
                                           "(WebOrderReadyTimeDesc, MinutesOffset, ButtonPosition) " &
                                           "Values ('Ready Now', 0, 6)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderReadyTime " &
                                           "(WebOrderReadyTimeDesc, MinutesOffset, ButtonPosition) " &
                                           "Values ('TBD', 0, 7)")
            End If
        Catch ex As Exception
            ' The exception is logged and swallowed. If it happens after CREATE TABLE, the rows
            ' inserted so far stay, and later runs skip seeding because the table now exists.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Creates WebOrderStatus with a description, three Bit flags and a button position, then seeds
    ''' seven statuses. Like the ready-time table, it is only created and seeded when missing.
    ''' </summary>
    Private Async Function AddWebOrderStatusTable() As Task
        Try
            If Await TableExists("WebOrderStatus") = False Then
                Await mAdo.SqlExecuteAsync("CREATE TABLE WebOrderStatus(WebOrderStatusId INT IDENTITY PRIMARY KEY, " &
                              " WebOrderStatusDesc nVarchar(50), SendEmail Bit, SendSMS Bit, CheckIn Bit, ButtonPosition Int)")
                Await AddIntegerFieldDefaultValue("WebOrderStatus", "ButtonPosition", 1)
                ' The Bit columns get their default from the same integer helper, and the value 0
                ' is stored as false.
                Await AddIntegerFieldDefaultValue("WebOrderStatus", "SendEmail", 0)
                Await AddIntegerFieldDefaultValue("WebOrderStatus", "SendSMS", 0)
                Await AddIntegerFieldDefaultValue("WebOrderStatus", "CheckIn", 0)
                ' Seed rows take positions 1 to 7. CheckIn is set for 'Picked Up', 'Delivered' and
                ' 'Order Cancelled', SendEmail for 'Ready For Pickup' and 'Out For Delivery', and
                ' SendSMS for none of them.
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderStatus " &
                                           "(WebOrderStatusDesc, SendEmail, SendSMS, CheckIn, ButtonPosition) " &
                                           "Values ('Picked Up', 0, 0, 1, 1)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderStatus " &
                                           "(WebOrderStatusDesc, SendEmail, SendSMS, CheckIn, ButtonPosition) " &
                                           "Values ('Delivered', 0, 0, 1, 2)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderStatus " &
                                           "(WebOrderStatusDesc, SendEmail, SendSMS, CheckIn, ButtonPosition) " &
                                           "Values ('In Kitchen', 0, 0, 0, 3)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderStatus " &
                                           "(WebOrderStatusDesc, SendEmail, SendSMS, CheckIn, ButtonPosition) " &
                                           "Values ('Ready For Pickup', 1, 0, 0, 4)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderStatus " &
                                           "(WebOrderStatusDesc, SendEmail, SendSMS, CheckIn, ButtonPosition) " &
                                           "Values ('Out For Delivery', 1, 0, 0, 5)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderStatus " &
                                           "(WebOrderStatusDesc, SendEmail, SendSMS, CheckIn, ButtonPosition) " &
                                           "Values ('Error: 111-2222', 0, 0, 0, 6)")
                Await mAdo.SqlExecuteAsync("Insert Into WebOrderStatus " &
                                           "(WebOrderStatusDesc, SendEmail, SendSMS, CheckIn, ButtonPosition) " &
                                           "Values ('Order Cancelled', 0, 0, 1, 7)")
            End If
        Catch ex As Exception
            ' This works like the ready-time step: the failure is logged, any rows already
            ' inserted stay, and seeding is not retried on a later run.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

End Class
End Namespace
