' Gives Entity Framework access to the point-of-sale database: menu, tickets, taxes, users,
' customers, transactions and location settings. Each DbSet property is a queryable table of one
' entity type. The constructor picks the connection, and OnModelCreating runs once when the model
' is first built to bind several entity types to explicit table names.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.Entity.ModelConfiguration
Imports SettingsHelpers


Public Class AppDBContext
    Inherits DbContext
    Implements INotifyPropertyChanged

    Public Sub New()
        ' The connection string comes from ConnectionString.ConnString, called with False.
        MyBase.New(ConnectionString.ConnString(False))
        ' Passing Nothing turns off database initialization, so Entity Framework never creates or
        ' alters the schema. The tables must already exist and match these entities.
        Database.SetInitializer(Of AppDBContext)(Nothing)

    End Sub


    Public Property RegularMenuItems() As DbSet(Of RegularMenuItem)
    Public Property MenuCategories() As DbSet(Of MenuCategory)
    Public Property OptionalGroups() As DbSet(Of OptionalGroup)
    Public Property OptionalLevels() As DbSet(Of OptionalLevel)
    Public Property Optionals() As DbSet(Of [Optional])
    Public Property MenuOptionalAssignments() As DbSet(Of MenuOptionalAssignment)
    Public Property Tickets() As DbSet(Of Ticket)
    Public Property TicketDetails() As DbSet(Of TicketDetail)
    Public Property Taxes() As DbSet(Of Tax)
    Public Property Review() As DbSet(Of Review)
    Public Property PosUsers() As DbSet(Of User)
    Public Property PosCustomers() As DbSet(Of PosCustomer)
    Public Property PosCustomerDetails() As DbSet(Of PosCustomerDetail)
    Public Property Customers() As DbSet(Of Customer)
    Public Property Transactions() As DbSet(Of [Transaction])
    Public Property LocationSettingsBoolean() As DbSet(Of LocationSettingBoolean)
    Public Property LocationSettingsNumeric() As DbSet(Of LocationSettingNumeric)
    Public Property LocationSettingsStrings() As DbSet(Of LocationSettingString)

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged


    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        Try
            ' These types get explicit table names. Types not listed here, such as Ticket, fall
            ' back to Entity Framework's default convention of the pluralized type name.
            modelBuilder.Entity(Of PosCustomer).ToTable("Customers")
            modelBuilder.Entity(Of PosCustomerDetail).ToTable("CustomerDetails")
            modelBuilder.Entity(Of User).ToTable("Users")
            modelBuilder.Entity(Of RegularMenuItem).ToTable("RegularMenu")
            modelBuilder.Entity(Of LocationSettingBoolean).ToTable("LocationSettingsBoolean")
            modelBuilder.Entity(Of LocationSettingNumeric).ToTable("LocationSettingsNumeric")
            modelBuilder.Entity(Of LocationSettingString).ToTable("LocationSettingsStrings")

        Catch ex As Exception
            ' A failure here is logged rather than rethrown, so any mappings after the failing
            ' line are not applied.
            ErrorLog.WriteErrorLog(ex)
        End Try
    End Sub

End Class
