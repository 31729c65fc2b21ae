' Helpers for the database upgrade steps: they move settings between registry keys, build default
' report XML and label template text, compose notice text for upgrade paths that are not
' supported, and change the schema of the inventory tables. Each method traps its own exceptions
' and writes them to ErrorLog, so one failing helper does not throw into the caller. Where a
' method returns a value, it falls back to an empty string, Nothing or its unchanged input. The
' two inventory schema steps are asynchronous, send their SQL through the shared mAdo object, and
' do nothing when StartupParameters.IsCallCenter is True.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports SettingsHelpers
Imports PosExtensions.Database.Ado
Imports PosExtensions.Database.Extensions.General

Namespace Database.Concurrency
Partial Public Class DatabaseVersionCheck

#Region " Private: Upgrade - Current Version "

    ''' <summary>
    ''' Reads an embedded manifest resource of the executing assembly into a byte array. The
    ''' filename must be the full manifest resource name, not a disk path. It returns Nothing both
    ''' when no such resource exists and when reading throws, so callers cannot tell those two cases
    ''' apart.
    ''' </summary>
    Private Shared Function ExtractResource(ByVal filename As String) As Byte()
        Try
            Using resFilestream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(filename)
                If resFilestream Is Nothing Then
                    Return Nothing
                Else
                    ' Return the resource
                    Dim ba(CInt(resFilestream.Length) - 1) As Byte
                    ' The buffer is sized from the stream length, so a zero-length resource gives
                    ' Dim ba(-1), an empty array, and Read copies nothing.
                    resFilestream.Read(ba, 0, ba.Length)
                    Return ba
                End If
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Strips every single quote from the text. The start of 1 and count of -1 make Replace scan
    ''' the whole string and replace all matches, using exact binary matching.
    ''' </summary>
    Private Function RemoveApostrophes(ByVal text As String) As String
        Try
            Return Replace(text, "'", "", 1, -1, CompareMethod.Binary)
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the default label layout as nine lines of tag placeholders, each ending in a &lt;CR
    ''' /&gt; tag followed by Environment.NewLine. The order is: order type and number, blank,
    ''' items, customer name, phone, address, city, blank, date and time.
    ''' </summary>
    Private Function SampleLabelTemplate() As String
        Dim ret As String = ""

        Try

            ret += "<ORDERTYPE /> #<ORDERNUMBER /><CR />" + Environment.NewLine
            ret += "<CR />" + Environment.NewLine
            ret += "<ORDERITEMS /><CR />" + Environment.NewLine
            ret += "<CUSTOMERNAME /><CR />" + Environment.NewLine
            ret += "<CUSTOMERPHONE /><CR />" + Environment.NewLine
            ret += "<CUSTOMERADDRESS /><CR />" + Environment.NewLine
            ret += "<CUSTOMERCITY /><CR />" + Environment.NewLine
            ret += "<CR />" + Environment.NewLine
            ret += "<DATE /> <TIME /><CR />" + Environment.NewLine


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Copies the SqlServerDatabaseName registry value into LocalDBDatabaseName, but only when
    ''' LocalDBDatabaseName is still blank.
    ''' </summary>
    Private Sub SetDataServiceDatabaseName()

        Try

            Dim sqlExpressDbName As String = RegistryHelpers.RegRead("Database", "SqlServerDatabaseName")
            Dim localDbName As String = RegistryHelpers.RegRead("Database", "LocalDBDatabaseName")

            ' Both values are checked after trimming, and the copy is trimmed too. For example, "
            ' PosDb " with an empty LocalDB value writes "PosDb". A LocalDB value that is already
            ' set, even one that differs, is never overwritten.
            If Len(Trim(sqlExpressDbName)) > 0 AndAlso Len(Trim(localDbName)) = 0 Then
                RegistryHelpers.RegWrite("Database", "LocalDBDatabaseName", Trim(sqlExpressDbName))
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    Private Sub DeleteDataServiceStartupRegKey()

        Try
            ' If the current user's Run key is missing, OpenSubKey returns Nothing. The exception
            ' from DeleteValue then goes to the catch and is logged.
            Using runKey As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Run", True)
                ' The False argument means an absent "DataService" value is not an error, so this
                ' step can run more than once.
                runKey.DeleteValue("DataService", False)
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Composes an upper-cased, multi-line upgrade notice that asks the user to get support
    ''' instructions for a required one-time registry entry. Lines are separated with vbCr only.
    ''' </summary>
    Private Sub ContactSupportForUpgradeInstructions()

        Try
            Dim msg As String = "UPGRADE MESSAGE: PLEASE CONTACT support@possupport.example"
            msg += vbCr + vbCr + "************************************************************************"
            msg += vbCr + UCase("Additional Info: This version 9 upgrade requires a one-time registry key entry to enable the automatic database update.") + vbCr + vbCr
            msg += vbCr + UCase("Please submit a support ticket or contact support@possupport.example to receive upgrade instructions.")
            msg += vbCr + "************************************************************************" + vbCr
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a minimal report definition with no data source fields. It has five sections, typed
    ''' 0 to 4 as Detail, Header, Footer, Page Header and Page Footer. The Footer is hidden and the
    ''' page header and footer are 30 and 20 high.
    ''' </summary>
    Private Function EmptyReport() As String
        Dim vsEmptyReport As String
        Try

            vsEmptyReport = "<?xml version=""1.0""?>"
            vsEmptyReport = vsEmptyReport & "<Reports>"
            vsEmptyReport = vsEmptyReport & "<Report version=""4.0.20143.23"">"
            vsEmptyReport = vsEmptyReport & "<Name>Empty Report</Name>"
            vsEmptyReport = vsEmptyReport & "<ReportInfo />"
            vsEmptyReport = vsEmptyReport & "<DataSource>"
            vsEmptyReport = vsEmptyReport & "<DataProvider>0</DataProvider>"
            vsEmptyReport = vsEmptyReport & "</DataSource>"
            vsEmptyReport = vsEmptyReport & "<Layout>"
            vsEmptyReport = vsEmptyReport & "<Orientation>1</Orientation>"
            vsEmptyReport = vsEmptyReport & "</Layout>"
            vsEmptyReport = vsEmptyReport & "<Font>"
            vsEmptyReport = vsEmptyReport & "<Name>Calibri</Name>"
            vsEmptyReport = vsEmptyReport & "<Size>9</Size>"
            vsEmptyReport = vsEmptyReport & "</Font>"
            vsEmptyReport = vsEmptyReport & "<CompatibilityOptions />"
            vsEmptyReport = vsEmptyReport & "<Groups />"
            vsEmptyReport = vsEmptyReport & "<Sections>"
            vsEmptyReport = vsEmptyReport & "<Section>"
            vsEmptyReport = vsEmptyReport & "<Name>Detail</Name>"
            vsEmptyReport = vsEmptyReport & "<Type>0</Type>"
            vsEmptyReport = vsEmptyReport & "</Section>"
            vsEmptyReport = vsEmptyReport & "<Section>"
            vsEmptyReport = vsEmptyReport & "<Name>Header</Name>"
            vsEmptyReport = vsEmptyReport & "<Type>1</Type>"
            vsEmptyReport = vsEmptyReport & "</Section>"
            vsEmptyReport = vsEmptyReport & "<Section>"
            vsEmptyReport = vsEmptyReport & "<Name>Footer</Name>"
            vsEmptyReport = vsEmptyReport & "<Type>2</Type>"
            vsEmptyReport = vsEmptyReport & "<Visible>0</Visible>"
            vsEmptyReport = vsEmptyReport & "</Section>"
            vsEmptyReport = vsEmptyReport & "<Section>"
            vsEmptyReport = vsEmptyReport & "<Name>Page Header</Name>"
            vsEmptyReport = vsEmptyReport & "<Type>3</Type>"
            vsEmptyReport = vsEmptyReport & "<Height>30</Height>"
            vsEmptyReport = vsEmptyReport & "</Section>"
            vsEmptyReport = vsEmptyReport & "<Section>"
            vsEmptyReport = vsEmptyReport & "<Name>Page Footer</Name>"
            vsEmptyReport = vsEmptyReport & "<Type>4</Type>"
            vsEmptyReport = vsEmptyReport & "<Height>20</Height>"
            vsEmptyReport = vsEmptyReport & "</Section>"
            vsEmptyReport = vsEmptyReport & "</Sections>"
            vsEmptyReport = vsEmptyReport & "<Fields />"
            vsEmptyReport = vsEmptyReport & "</Report>"
            vsEmptyReport = vsEmptyReport & "</Reports>"

            Return vsEmptyReport

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Composes the notice shown when the database revision is newer than this build supports. It
    ''' puts both numbers in the text; for example, dbRevision 12 and dbSupported 10 give the lines
    ''' "Current database revision: 12" and "Database revision supported by this version: 10".
    ''' </summary>
    Private Sub OutdatedVersionAlert(ByVal dbRevision As Integer, ByVal dbSupported As Integer)

        Try

            Dim msg As String = " Error: The current database requires a newer version of WelsanexPOS 9"
            msg += vbCr + vbCr + "-----------------------------------"
            msg += vbCr + UCase("Additional Info: This error may occur after a database backup has been restored.") + vbCr + vbCr
            msg += vbCr + UCase("The data service application must be updated to use this database.") + vbCr + vbCr
            msg += vbCr + "-- Current database revision: " & dbRevision
            msg += vbCr + "-- Database revision supported by this version: " & dbSupported & vbCr & vbCr
            msg += vbCr + "Download and install the latest release of WelsanexPOS 9 to resolve this error" + vbCr
            msg += vbCr + "-----------------------------------" + vbCr

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Composes the notice text saying that version 7 must be installed first, because some
    ''' database updates only run under it.
    ''' </summary>
    Private Sub RunVersion7FirstMessage()
        Try
            Dim msg As String = "UPGRADE MESSAGE: PLEASE INSTALL POS VERSION 7 FIRST"
            msg += vbCr + vbCr + "************************************************************************"
            msg += vbCr + UCase("Additional Info: This upgrade requires database updates that occur only when Pos Version 7 in installed.") + vbCr + vbCr
            msg += vbCr + UCase("Install Pos Version 7 (demo or full version), reboot and try again")
            msg += vbCr + "************************************************************************" + vbCr

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the TransactionType registry value to "1" when ProcessorType reads as 5 or 6. A blank
    ''' or non-numeric ProcessorType makes CDbl throw, so the error is logged and nothing is
    ''' written.
    ''' </summary>
    Private Sub SetDatacapDefaultTransactionType()
        Try

            Dim processorType As String = SettingsHelpers.RegistryHelpers.RegRead("CreditCards", "ProcessorType")
            ' Or evaluates both sides, so CDbl runs twice on the same value.
            If CDbl(processorType) = 5 Or
                CDbl(processorType) = 6 Then
                RegistryHelpers.RegWrite("CreditCards", "TransactionType", "1")
            End If

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a sample report bound to the Users record source, with a fixed connection string and
    ''' a 9360-wide layout in Arial 9.
    ''' </summary>
    Private Function TestReport() As String

        Dim vsReport As String

        Try

            vsReport = "<?xml version=""1.0"" encoding=""windows-1252"" ?>"
            vsReport = vsReport & "<Reports>"
            vsReport = vsReport & "<!-- Report *** Test Report *** -->"
            vsReport = vsReport & "<Report>"
            vsReport = vsReport & "<Name>Test Report</Name>"
            vsReport = vsReport & "<DataSource>"
            vsReport = vsReport & "<ConnectionString>Provider=SqlNCLI11;Integrated Security=SSPI;Persist Security Info=False;User ID="";Initial Catalog=WelsanexPos;Data Source=PosStation1\SqlEXPRESS;Initial File Name="";Server SPN=""</ConnectionString>"
            vsReport = vsReport & "<RecordSource>Users</RecordSource>"
            vsReport = vsReport & "</DataSource>"
            vsReport = vsReport & "<Layout>"
            vsReport = vsReport & "<Width>9360</Width>"
            vsReport = vsReport & "<Orientation>1</Orientation>"
            vsReport = vsReport & "</Layout>"
            vsReport = vsReport & "<Font>"
            vsReport = vsReport & "<Name>Arial</Name>"
            vsReport = vsReport & "<Size>9</Size>"
            vsReport = vsReport & "</Font>"
            vsReport = vsReport & "<Groups>"
            vsReport = vsReport & "</Groups>"
            vsReport = vsReport & "<Sections>"
            vsReport = vsReport & "<Section>"
            vsReport = vsReport & "<Name>Detail</Name>"
            vsReport = vsReport & " <Height>500</Height>"
            vsReport = vsReport & "</Section>"
            vsReport = vsReport & "<Section>"
            vsReport = vsReport & "<Name>Header</Name>"
            vsReport = vsReport & "<Type>1</Type>"
            vsReport = vsReport & " <Height>1000</Height>"
            vsReport = vsReport & "</Section>"
            vsReport = vsReport & "<Section>"
            vsReport = vsReport & "<Name>Footer</Name>"
            vsReport = vsReport & "<Type>2</Type>"
            vsReport = vsReport & "<Visible>0</Visible>"
            vsReport = vsReport & "</Section>"
            vsReport = vsReport & "<Section>"
            vsReport = vsReport & "<Name>Page Header</Name>"
            vsReport = vsReport & "<Type>3</Type>"
            vsReport = vsReport & " <Height>600</Height>"
            vsReport = vsReport & "</Section>"
            vsReport = vsReport & "<Section>"
            vsReport = vsReport & "<Name>Page Footer</Name>"
            vsReport = vsReport & "<Type>4</Type>"
            vsReport = vsReport & " <Height>500</Height>"
            vsReport = vsReport & "</Section>"
            vsReport = vsReport & "</Sections>"
            vsReport = vsReport & "<Fields>"
            ' DivLine1 sits in section type 3, the Page Header. It starts at Top 570 and is 30
            ' high, so it ends at 600, exactly the Page Header height. It is 9360 wide like the
            ' layout, so it draws a full-width rule along the bottom of the header.
            vsReport = vsReport & "<Field>"
            vsReport = vsReport & "<Name>DivLine1</Name>"
            vsReport = vsReport & "<Section>3</Section>"
            vsReport = vsReport & "<Top>570</Top>"
            vsReport = vsReport & "<Width>9360</Width>"
            vsReport = vsReport & " <Height>30</Height>"
            vsReport = vsReport & "<BackStyle>1</BackStyle>"
            vsReport = vsReport & "<BackColor>0</BackColor>"
            vsReport = vsReport & "</Field>"
            vsReport = vsReport & "</Fields>"
            vsReport = vsReport & "</Report>"
            vsReport = vsReport & "</Reports>"

            Return vsReport

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return ""
        End Try

    End Function

#End Region


#Region " Private: Upgrade - Version 7 "


    ''' <summary>
    ''' Rewrites the function names UCase and LCase to Upper and Lower. For example, "Select
    ''' UCase(Name) From Users" becomes "Select Upper(Name) From Users". The match is plain,
    ''' case-sensitive text, so the names are replaced wherever they appear, including inside longer
    ''' words or string literals. A Nothing input throws inside the Try and is returned as Nothing.
    ''' </summary>
    Private Function SqlCaseFix(ByVal sql As String) As String
        Try
            Return sql.Replace("UCase", "Upper").Replace("LCase", "Lower")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return sql
        End Try
    End Function

    ''' <summary>
    ''' Copies seven settings one by one from Peripherals\CallerId to Peripherals\CallerIdBox. If
    ''' any read or write throws, the remaining copies are skipped and the error is logged.
    ''' </summary>
    Private Sub ImportCallerIdSettings()

        Try
            RegistryHelpers.RegWrite("Peripherals\CallerIdBox", "Interface", RegistryHelpers.RegRead("Peripherals\CallerId", "Interface"))
            RegistryHelpers.RegWrite("Peripherals\CallerIdBox", "CommPort", RegistryHelpers.RegRead("Peripherals\CallerId", "CommPort"))
            RegistryHelpers.RegWrite("Peripherals\CallerIdBox", "Enabled", RegistryHelpers.RegRead("Peripherals\CallerId", "Enabled"))
            RegistryHelpers.RegWrite("Peripherals\CallerIdBox", "Local", RegistryHelpers.RegRead("Peripherals\CallerId", "Local"))
            RegistryHelpers.RegWrite("Peripherals\CallerIdBox", "UDPPort", RegistryHelpers.RegRead("Peripherals\CallerId", "UDPPort"))
            RegistryHelpers.RegWrite("Peripherals\CallerIdBox", "Broadcast", RegistryHelpers.RegRead("Peripherals\CallerId", "Broadcast"))
            RegistryHelpers.RegWrite("Peripherals\CallerIdBox", "ShowCallerIDPopup", RegistryHelpers.RegRead("Peripherals\CallerId", "ShowCallerIDPopup"))
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Sub


#End Region




#Region "Version 8"

    ''' <summary>
    ''' Pairs an optional group id with a button count.
    ''' </summary>
    Private Class OptionalGroupIdButtonCount

        Public Property ButtonCount As Integer
        Public Property OptionalGroupId As Integer

    End Class

#End Region

#Region "Version 9"

    ''' <summary>
    ''' Rebuilds the InventoryUsage.Archived column from scratch and then marks every existing row
    ''' as archived.
    ''' </summary>
    Private Async Function FixInventoryUsageArchivedField() As Task

        Try
            If StartupParameters.IsCallCenter = True Then Return

            ' The drop must come before the add so the column is recreated rather than duplicated,
            ' and the update must come after the add because it needs the column to exist. Each
            ' step is awaited in turn, so an exception stops the later steps.
            Await DropColumn("InventoryUsage", "Archived")
            Await AddBooleanField("InventoryUsage", "Archived")
            ' Set All Records To Archived!
            Await mAdo.SqlExecuteAsync("Update InventoryUsage Set Archived = 1")

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try

    End Function

    ''' <summary>
    ''' Creates the InventoryAuditLog table. Id is an identity primary key, IsSynced defaults to 0
    ''' and RowGuid defaults to NewId(), so inserts may leave out those three columns.
    ''' </summary>
    Private Async Function AddInventoryAuditLogTable() As Task
        Try
            If StartupParameters.IsCallCenter = True Then Return
            Await mAdo.SqlExecuteAsync("Create Table InventoryAuditLog (Id Int Identity Primary Key, InventoryItemId Int, Quantity Float, TableName NVarChar(25), Application NVarChar(50), " +
                                       "Method NVarChar(50), Notes NVarChar(255), UserId Int, TimeStamp DateTime2, StoreId NVarChar(36), IsSynced Bit Default 0, RowGuid UniqueIdentifier Default NewId())")
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Function

#End Region


End Class
End Namespace
