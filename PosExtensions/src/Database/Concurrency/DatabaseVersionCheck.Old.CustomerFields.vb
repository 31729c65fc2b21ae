' Schema upgrade steps for the partial DatabaseVersionCheck class add customer columns, widen a
' ticket column and create a custom report table. Each step catches its own exception and writes
' it to the error log, so a failure never reaches the caller. Within a step, statements run in
' order and the first failure skips the rest.
Imports SettingsHelpers
Namespace Database.Concurrency

Partial Public Class DatabaseVersionCheck

#Region "Old Version Checks"

#End Region

#Region "Add Fields"

    ''' <summary>
    ''' Adds three text columns to CustomerDetails, 20, 25 and 35 characters wide; if one add
    ''' throws, the later ones are not attempted.
    ''' </summary>
    Private Async Function AddCustomerDetailsDistanceDurationFields() As Task
        Try
            Await DatabaseHelpers.AddVarCharColumn("CustomerDetails", "Distance", 20)
            Await DatabaseHelpers.AddVarCharColumn("CustomerDetails", "Duration", 25)
            Await DatabaseHelpers.AddVarCharColumn("CustomerDetails", "Geocode", 35)
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try
    End Function

    Private Async Function AddCustomerDetailsFields() As Task
        Try
            Await DatabaseHelpers.AddVarCharColumn("Customers", "UserDefinedField1", 50)
            Await DatabaseHelpers.AddVarCharColumn("Customers", "UserDefinedField2", 50)
            Await DatabaseHelpers.AddVarCharColumn("Customers", "UserDefinedField3", 50)
            Await AddIntegerField("Customers", "CustomerImageId")
            ' The default is set right after each column is added, because a default needs its
            ' column to exist first.
            Await AddIntegerFieldDefaultValue("Customers", "CustomerImageId", 0)
            Await AddIntegerField("Customers", "SignatureImageId")
            Await AddIntegerFieldDefaultValue("Customers", "SignatureImageId", 0)
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try
    End Function
    Private Async Function AddCustomerUserNameField() As Task
        Try
            ' The existence check lets this step run again without trying to add UserName twice.
            If Await DatabaseHelpers.ColumnExists("Customers", "UserName") = False Then
                Await DatabaseHelpers.AddVarCharColumn("Customers", "UserName", 100)
            End If
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try
    End Function
    Private Async Function IncreaseTicketDetailsItemNameSize() As Task
        Try
            ' ItemName is redeclared as NVarChar(100) with a raw ALTER statement.
            Await mAdo.SqlExecuteAsync("Alter Table TicketDetails Alter Column ItemName NVarChar (100);")
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try
    End Function

    Private Async Function AddCustomReportFields() As Task
        Try
            ' If ReportDefinitions already exists, CREATE throws and the catch skips the inserts,
            ' so the slots are not seeded twice.
            Await mAdo.SqlExecuteAsync("CREATE TABLE ReportDefinitions(ReportDefinitionID INT IDENTITY(1,1) NOT NULL, " &
                                       "ButtonText nVarchar(50), IsEnabled Bit, ImageId Int, ReportDefinition nVarchar(Max))")
            ' The loop checks after each insert: counter 1 through 10 give "Custom Report 1" to
            ' "Custom Report 10", then 11 ends it.
            Dim counter As Integer = 1
            Do
                ' Single quotes in the empty report text are doubled so it fits inside a SQL
                ' string literal.
                Await mAdo.SqlExecuteAsync("Insert Into ReportDefinitions(ButtonText, IsEnabled, ImageId, ReportDefinition) " &
                                           "Values (" &
                                           "'Custom Report " & counter.ToString & "', " &
                                           "0, " &
                                           "0, " &
                                           "'" & EmptyReport().ToString.Replace("'", "''") & "')")
                counter += 1
            Loop Until counter > 10
        Catch ex As Exception
            ex.WriteErrorLog()
        End Try
    End Function

#End Region
End Class

End Namespace
