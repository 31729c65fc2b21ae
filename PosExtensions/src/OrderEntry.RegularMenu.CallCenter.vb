' Loads menu data for order entry from the database, logging any exception and returning Nothing
' instead of throwing. GetItemTypes reads the whole ItemTypes set through the Entity Framework
' context. RegularMenuItemsListCallCenter runs raw SQL through a SqlDataReader and maps each row
' with nonzero Visibility into a RegularMenu, giving each column its own fallback when it is null.
' A stored setting picks the sort column, and the call-center startup flag decides whether StoreId
' comes from the row. The two methods share no state and can be called in any order.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class OrderEntry

    ''' <summary>
    ''' ToListAsync materializes every item type before the Using block disposes the context, so the
    ''' returned list no longer needs the connection.
    ''' </summary>
    Public Shared Async Function GetItemTypes() As Task(Of IEnumerable(Of ItemType))
        Try
            Using db = New AppDBContext()
                Return Await db.ItemTypes.ToListAsync()
            End Using
        Catch ex As Exception
            ' Any failure, such as an unreachable database, is logged, and callers receive
            ' Nothing, which they must tell apart from an empty list.
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    Public Shared Async Function RegularMenuItemsListCallCenter() As Task(Of IEnumerable(Of RegularMenu))
        Try
            Dim menu = New List(Of RegularMenu)
            ' Rows with Visibility 0 are filtered out in SQL, and so are rows where it is NULL,
            ' because a NULL comparison is never true. Only one of two fixed column names is
            ' appended after ORDER BY, so no outside text reaches the query.
            Dim mySQL = "Select * From RegularMenu Where Visibility<>0 Order By "
            ' When the setting is missing, the default False applies and rows come back in
            ' ButtonPosition order. When it is True, they are sorted by ItemName.
            If Await Utilities.MiscUtilities.GetBool("OrderMenuItemsAlphabetically", False) Then
                mySQL &= "ItemName"
            Else
                mySQL &= "ButtonPosition"
            End If
            Using connection = New SqlConnection(ConnectionString.ConnString(False))
                connection.Open()
                Using command As New SqlCommand(mySQL, connection)
                    Using dr As SqlDataReader = Await command.ExecuteReaderAsync()
                        Dim M As RegularMenu
                        While Await dr.ReadAsync()
                            M = New RegularMenu
                            With M
                                .RegularItemId = IntOrDefault(dr("RegularItemId"), 0)
                                .RevenueCenterId = IntOrDefault(dr("RevenueCenterId"), 0)
                                ' A null ItemName becomes the literal text "NULL". Description,
                                ' prep text and web description fall back to ItemName, so a row
                                ' with all four null shows "NULL" in each of them.
                                .ItemName = StringOrDefault(dr("ItemName"), "NULL")
                                .ItemDescription = StringOrDefault(dr("ItemDescription"), .ItemName)
                                .PrepText = StringOrDefault(dr("PrepText"), .ItemName)
                                .Visibility = IntOrDefault(dr("Visibility"), 2)
                                .ButtonPosition = IntOrDefault(dr("ButtonPosition"), 0)
                                .SKU = StringOrDefault(dr("SKU"), String.Empty)
                                .MenuCategoryId = IntOrDefault(dr("MenuCategoryId"), 0)
                                .Price = DoubleOrDefault(dr("Price"), 0)
                                ' BonusPrice falls back to the Price already assigned above, so
                                ' that assignment must stay first. For example, Price 4.5 with a
                                ' null BonusPrice gives a BonusPrice of 4.5.
                                .BonusPrice = DoubleOrDefault(dr("BonusPrice"), .Price)
                                .PLU = IntOrDefault(dr("PLU"), 0)
                                .PriceByWeight = BoolOrDefault(dr("PriceByWeight"), False)
                                .PriceByWeightMultiplier = DoubleOrDefault(dr("PriceByWeightMultiplier"), 0)
                                .PriceByWeightSuffix = StringOrDefault(dr("PriceByWeightSuffix"), String.Empty)
                                ' Unlike the other ids, a null TaxRateId defaults to 1 rather than
                                ' 0.
                                .TaxRateId = IntOrDefault(dr("TaxRateId"), 1)
                                .ContainerCharge = DoubleOrDefault(dr("ContainerCharge"), 0)
                                .Deposit = DoubleOrDefault(dr("Deposit"), 0)
                                .OrderTypeId = IntOrDefault(dr("OrderTypeId"), 0)
                                .WebDescription = StringOrDefault(dr("WebDescription"), .ItemName)
                                .AdditionalPrepTime = StringOrDefault(dr("AdditionalPrepTime"), 0)
                                .FoodStampable = BoolOrDefault(dr("FoodStampable"), False)
                                .VerifyAge = BoolOrDefault(dr("VerifyAge"), False)
                                .ExcludeFromCombos = BoolOrDefault(dr("ExcludeFromCombos"), False)
                                .Prep1 = BoolOrDefault(dr("Prep1"), False)
                                .Prep2 = BoolOrDefault(dr("Prep2"), False)
                                .Prep3 = BoolOrDefault(dr("Prep3"), False)
                                .Prep4 = BoolOrDefault(dr("Prep4"), False)
                                .Prep5 = BoolOrDefault(dr("Prep5"), False)
                                .Prep6 = BoolOrDefault(dr("Prep6"), False)
                                .Prep7 = BoolOrDefault(dr("Prep7"), False)
                                .Prep8 = BoolOrDefault(dr("Prep8"), False)
                                .Prep9 = BoolOrDefault(dr("Prep9"), False)
                                .Prep10 = BoolOrDefault(dr("Prep10"), False)
                                .Label1 = BoolOrDefault(dr("Label1"), False)
                                .Label2 = BoolOrDefault(dr("Label2"), False)
                                .Label3 = BoolOrDefault(dr("Label3"), False)
                                .Label4 = BoolOrDefault(dr("Label4"), False)
                                .Label5 = BoolOrDefault(dr("Label5"), False)
                                .RestrictDays = BoolOrDefault(dr("RestrictDays"), False)
                                .Day1 = BoolOrDefault(dr("Day1"), False)
                                .Day2 = BoolOrDefault(dr("Day2"), False)
                                .Day3 = BoolOrDefault(dr("Day3"), False)
                                .Day4 = BoolOrDefault(dr("Day4"), False)
                                .Day5 = BoolOrDefault(dr("Day5"), False)
                                .Day6 = BoolOrDefault(dr("Day6"), False)
                                .Day7 = BoolOrDefault(dr("Day7"), False)
                                .ButtonImageId = IntOrDefault(dr("ButtonImageId"), 0)
                                .RecipeImageId = IntOrDefault(dr("RecipeImageId"), 0)
                                .LoyaltyPointValue = IntOrDefault(dr("LoyaltyPointValue"), 0)
                                .LoyaltyPointRedemption = IntOrDefault(dr("LoyaltyPointRedemption"), 0)
                                .ExcludeFromSpecialPricing = BoolOrDefault(dr("ExcludeFromSpecialPricing"), False)
                                .ExcludeFromEventPricing = BoolOrDefault(dr("ExcludeFromEventPricing"), False)
                                .ExcludeFromDiscounts = BoolOrDefault(dr("ExcludeFromDiscounts"), False)
                                .ERPID = StringOrDefault(dr("ERPID"), String.Empty)
                                ' A null TimeOn falls back to the short-time text of
                                ' Date.MinValue. The TimeSpan keeps only the hour, minute and
                                ' second of the resulting Date, so 14:30:15 on any day becomes
                                ' 14:30:15. TimeOn itself stores the culture-dependent short-time
                                ' string.
                                Dim onTime = DateOrDefault(dr("TimeOn"), Date.MinValue.ToShortTimeString)
                                .TimeSpanOn = New TimeSpan(Microsoft.VisualBasic.DateAndTime.Hour(onTime), Microsoft.VisualBasic.DateAndTime.Minute(onTime), Microsoft.VisualBasic.DateAndTime.Second(onTime))
                                .TimeOn = onTime.ToShortTimeString
                                ' TimeOff is handled the same way as TimeOn, with the same
                                ' fallback.
                                Dim offTime = DateOrDefault(dr("TimeOff"), Date.MinValue.ToShortTimeString)
                                .TimeSpanOff = New TimeSpan(Microsoft.VisualBasic.DateAndTime.Hour(offTime), Microsoft.VisualBasic.DateAndTime.Minute(offTime), Microsoft.VisualBasic.DateAndTime.Second(offTime))
                                .TimeOff = offTime.ToShortTimeString
                                .Availability = IntOrDefault(dr("Availability"), 0)
                                .WebImageId = IntOrDefault(dr("WebImageId"), 0)
                                .dnButtonBackground = StringOrDefault(dr("dnButtonBackground"), "DarkSlateGray")
                                .dnButtonImagePathFill = StringOrDefault(dr("dnButtonImagePathFill"), "White")
                                .dnButtonForeground = StringOrDefault(dr("dnButtonForeground"), "White")
                                .dnImageType = IntOrDefault(dr("dnImageType"), 0)
                                .dnImagePathId = IntOrDefault(dr("dnImagePathId"), 0)
                                Dim mgvr = IntOrDefault(dr("ModifierGroupsVisibleRows"), 3)
                                ' Zero, negative and null values all become 3 visible rows. For
                                ' example, -1 becomes 3 and 5 stays 5.
                                .ModifierGroupsVisibleRows = If(mgvr > 0, mgvr, 3)
                                .RetailFavorite = BoolOrDefault(dr("RetailFavorite"), False)
                                ' In call-center mode the row must contain a StoreId column.
                                ' Indexing a missing column throws, so the method would log the
                                ' error and return Nothing. Outside call-center mode StoreId is
                                ' set to 0.
                                If StartupParameters.IsCallCenter() Then
                                    .StoreId = StringOrDefault(dr("StoreId"), String.Empty)
                                Else
                                    .StoreId = 0
                                End If
                            End With
                            menu.Add(M)
                        End While

                        ' The reader, command and connection are closed here, and the enclosing
                        ' Using blocks dispose them again on exit, which these ADO.NET objects
                        ' accept.
                        command.Dispose()
                        dr.Close()
                        connection.Close()
                        connection.Dispose()
                    End Using
                End Using
            End Using
            ' When no rows match, this returns an empty list. Nothing is returned only after an
            ' exception has been logged.
            Return menu
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
