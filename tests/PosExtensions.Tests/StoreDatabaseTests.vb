' StoreDatabase builds a new database for a test class. It makes a unique temporary folder, points
' an environment variable at it, takes the catalog name from the configured connection string, and
' runs the creation script and then the seed script found under Database in the build output.
' StoreDatabaseTests receives that instance as a class fixture, so xUnit creates it once before
' the class's first test and disposes it after the last. Classes in the same collection do not run
' in parallel, which keeps them from working on the database at the same time.
Imports System.IO
Imports LormeTia
Imports PosExtensions

''' <summary>
''' A fresh store database in a temporary folder, made by 010's own script runner from the
''' schema script and the seed data that ship beside the assembly (Database/).
''' </summary>
Public Class StoreDatabase
    Implements IDisposable

    ''' <summary>
    ''' A new GUID in N form, 32 hex digits with no hyphens, makes the folder unique for each
    ''' fixture instance.
    ''' </summary>
    Public ReadOnly Property Folder As String = Path.Combine(Path.GetTempPath(), "PosExtensionsTests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' The variable is process-wide and is set before either script runs; a later fixture
        ' instance replaces it with its own folder.
        Environment.SetEnvironmentVariable("WELSANEX_SQL_FOLDER", Folder)
        Dim databaseName = New System.Data.SqlClient.SqlConnectionStringBuilder(SettingsHelpers.ConnectionString.ConnString()).InitialCatalog
        Dim scripts = Path.Combine(AppContext.BaseDirectory, "Database")
        Dim helpers As New SqlServerHelpers()
        helpers.RunSqlServerScriptNewDb(Path.Combine(scripts, "CreateDatabase.sql"), databaseName, False)
        ' The seed script runs only after the creation script has built the schema it fills.
        helpers.RunSqlServerScript(Path.Combine(scripts, "SeedData.sql"), databaseName)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Any failure to delete is swallowed, so disposal never throws.
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub

End Class

''' <summary>
''' 010's own functions against the new database: login, an order saved and read back, an entity
''' query and the schema-update check.
''' </summary>
<Collection("Store database")>
Public Class StoreDatabaseTests
    Implements IClassFixture(Of StoreDatabase)

    ''' <summary>
    ''' The fixture parameter is unused; asking for it is what makes xUnit build the database before
    ''' these tests run.
    ''' </summary>
    Public Sub New(database As StoreDatabase)
    End Sub

    <Fact>
    Public Async Function LoginIdOfTheSeededManagerLogsIn() As Task
        Dim status = Await LoginUtilities.UserLogin(Enums.LoginMethod.LoginId, 1234)
        Assert.Equal(1, status.UserId)
        Assert.Equal(Enums.UserStatus.Valid, status.UserStatus)
    End Function

    <Fact>
    Public Async Function LoginIdOfADisabledUserIsRefused() As Task
        Using db As New AppDBContext()
            db.Users.Add(New User With {.FirstName = "Dana", .LastName = "Former", .LoginId = 4321, .PermissionId = 2, .Disable = True})
            Await db.SaveChangesAsync()
        End Using
        Dim status = Await LoginUtilities.UserLogin(Enums.LoginMethod.LoginId, 4321)
        ' A disabled login id still resolves to a user, unlike the unknown id below, which yields
        ' 0 and InvalidLoginId.
        Assert.NotEqual(0, status.UserId)
        Assert.Equal(Enums.UserStatus.Disabled, status.UserStatus)
    End Function

    <Fact>
    Public Async Function UnknownLoginIdIsRefused() As Task
        Dim status = Await LoginUtilities.UserLogin(Enums.LoginMethod.LoginId, 9999)
        Assert.Equal(0, status.UserId)
        Assert.Equal(Enums.UserStatus.InvalidLoginId, status.UserStatus)
    End Function

    <Fact>
    Public Async Function UserNameAndRightPasswordLogIn() As Task
        Dim status = Await LoginUtilities.UserLogin(Enums.LoginMethod.UsernamePassword, userName:="server", password:="server")
        Assert.Equal(2, status.UserId)
        Assert.Equal(Enums.UserStatus.Valid, status.UserStatus)
    End Function

    <Fact>
    Public Async Function UserNameAndWrongPasswordAreRefused() As Task
        Dim status = Await LoginUtilities.UserLogin(Enums.LoginMethod.UsernamePassword, userName:="server", password:="wrong")
        Assert.Equal(Enums.UserStatus.InvalidPassword, status.UserStatus)
    End Function

    <Fact>
    Public Async Function SavedOrderReadsBack() As Task
        Dim order As New Ticket With {.UserId = 2, .TerminalId = 1, .OrderTypeId = 1, .SeatingChartId = 1, .Guests = 2, .Subtotal = 11.99, .Tax1 = 0.96, .CustomerName = "", .Notes = ""}
        Dim burger As New TicketDetail With {.Qty = 1, .ItemName = "Burger", .PriceEach = 11.99, .TaxRateId = 1, .ItemType = Enums.eItemTypeId.RegularItem, .ItemId = 3, .GuestId = 1}
        Dim orderId = Await OrderEntry.SaveOrder(order, New List(Of TicketDetail) From {burger}, False, 0, False, False, False, False, False)
        Assert.True(orderId > 0)

        Dim saved = Await OrderEntry.GetOrder(orderId)
        Assert.Equal(orderId, saved.TicketId)
        Assert.Equal(2, saved.UserId)
        Assert.Equal(1, saved.OrderTypeId)
        ' Both values are rounded to 2 decimals before they are compared.
        Assert.Equal(11.99, saved.Subtotal.GetValueOrDefault, 2)
        Dim items = Await OrderEntry.GetOrderDetails(orderId, 30)
        Assert.Equal("Burger", Assert.Single(items).ItemName)
    End Function

    <Fact>
    Public Async Function EntityQueryReadsTheSeededMenuAndUsers() As Task
        Using db As New AppDBContext()
            ' Only items with a nonzero Visibility are counted, and the seed is expected to hold 7
            ' of them.
            Assert.Equal(7, db.RegularMenuItems.Where(Function(x) x.Visibility <> 0).Count())
        End Using
        Dim manager = Await _userAndPermissionsClasses.UserById(1)
        Assert.Equal("Mary Manager", manager.FullNameFirstLast)
    End Function

    <Fact>
    Public Async Function SchemaUpdateCheckFindsTheCurrentVersion() As Task
        Assert.True(Await New Database.Concurrency.DatabaseVersionCheck().DatabaseUpdate())
        Assert.Equal(364, Await _locationSettings.NumericSetting("DatabaseVersion"))
    End Function

End Class
