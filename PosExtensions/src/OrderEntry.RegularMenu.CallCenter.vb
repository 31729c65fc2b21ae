Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class OrderEntry

    ''' <summary>
    ''' ToListAsync loads every row before the context is disposed at End Using. On error the
    ''' failure is logged and the function returns Nothing.
    ''' </summary>
    Public Shared Async Function GetItemTypes() As Task(Of IEnumerable(Of ItemType))
        Try
            Using db = New AppDBContext()
                Return Await db.ItemTypes.ToListAsync()
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows whose Visibility is not 0, in one of the two sort orders. Any failure is
    ''' logged and returns Nothing, not an empty list, so callers must check for Nothing.
    ''' </summary>
    Public Shared Async Function RegularMenuItemsListCallCenter() As Task(Of IEnumerable(Of RegularMenu))
        Try
            Dim menu = New List(Of RegularMenu)
            ' Only one of two fixed column names is ever appended to the query text, so the
            ' setting picks the sort order but never adds anything else to the SQL.
            Dim mySQL = "Select * From RegularMenu Where Visibility<>0 Order By "
            If Await Utilities.MiscUtilities.GetBool("OrderMenuItemsAlphabetically", False) Then
                mySQL &= "ItemName"
            Else
                mySQL &= "ButtonPosition"
            End If
            Dim connection = New SqlConnection(ConnectionString.ConnString(False))
            connection.Open()
            Dim command As New SqlCommand(mySQL, connection)
            Dim dr As SqlDataReader = Await command.ExecuteReaderAsync()
            Dim M As RegularMenu
            While Await dr.ReadAsync()
                M = New RegularMenu
                With M
                    .RegularItemId = IsIntNullOrEmpty(dr("RegularItemId"), 0)
                    .RevenueCenterId = IsIntNullOrEmpty(dr("RevenueCenterId"), 0)
                    .ItemName = IsStringNullOrEmpty(dr("ItemName"), "NULL")
                    ' ItemName must be assigned above this line: the description, prep text and
                    ' web description all fall back to it, so a missing name shows "NULL" in all
                    ' four fields.
                    .ItemDescription = IsStringNullOrEmpty(dr("ItemDescription"), .ItemName)
                    .PrepText = IsStringNullOrEmpty(dr("PrepText"), .ItemName)
                    .Visibility = IsIntNullOrEmpty(dr("Visibility"), 2)
                    .ButtonPosition = IsIntNullOrEmpty(dr("ButtonPosition"), 0)
                    .SKU = IsStringNullOrEmpty(dr("SKU"), String.Empty)
                    .MenuCategoryId = IsIntNullOrEmpty(dr("MenuCategoryId"), 0)
                    .Price = IsDoubleNullOrEmpty(dr("Price"), 0)
                    ' Price must be assigned first; a missing bonus price copies the regular
                    ' price, so 4.50 with no bonus price gives a bonus price of 4.50.
                    .BonusPrice = IsDoubleNullOrEmpty(dr("BonusPrice"), .Price)
                    .PLU = IsIntNullOrEmpty(dr("PLU"), 0)
                    .PriceByWeight = IsBoolNullOrEmpty(dr("PriceByWeight"), False)
                    .PriceByWeightMultiplier = IsDoubleNullOrEmpty(dr("PriceByWeightMultiplier"), 0)
                    .PriceByWeightSuffix = IsStringNullOrEmpty(dr("PriceByWeightSuffix"), String.Empty)
                    ' Items with no tax rate get rate id 1.
                    .TaxRateId = IsIntNullOrEmpty(dr("TaxRateId"), 1)
                    .ContainerCharge = IsDoubleNullOrEmpty(dr("ContainerCharge"), 0)
                    .Deposit = IsDoubleNullOrEmpty(dr("Deposit"), 0)
                    .OrderTypeId = IsIntNullOrEmpty(dr("OrderTypeId"), 0)
                    .WebDescription = IsStringNullOrEmpty(dr("WebDescription"), .ItemName)
                    .AdditionalPrepTime = IsStringNullOrEmpty(dr("AdditionalPrepTime"), 0)
                    .FoodStampable = IsBoolNullOrEmpty(dr("FoodStampable"), False)
                    .VerifyAge = IsBoolNullOrEmpty(dr("VerifyAge"), False)
                    .ExcludeFromCombos = IsBoolNullOrEmpty(dr("ExcludeFromCombos"), False)
                    .Prep1 = IsBoolNullOrEmpty(dr("Prep1"), False)
                    .Prep2 = IsBoolNullOrEmpty(dr("Prep2"), False)
                    .Prep3 = IsBoolNullOrEmpty(dr("Prep3"), False)
                    .Prep4 = IsBoolNullOrEmpty(dr("Prep4"), False)
                    .Prep5 = IsBoolNullOrEmpty(dr("Prep5"), False)
                    .Prep6 = IsBoolNullOrEmpty(dr("Prep6"), False)
                    .Prep7 = IsBoolNullOrEmpty(dr("Prep7"), False)
                    .Prep8 = IsBoolNullOrEmpty(dr("Prep8"), False)
                    .Prep9 = IsBoolNullOrEmpty(dr("Prep9"), False)
                    .Prep10 = IsBoolNullOrEmpty(dr("Prep10"), False)
                    .Label1 = IsBoolNullOrEmpty(dr("Label1"), False)
                    .Label2 = IsBoolNullOrEmpty(dr("Label2"), False)
                    .Label3 = IsBoolNullOrEmpty(dr("Label3"), False)
                    .Label4 = IsBoolNullOrEmpty(dr("Label4"), False)
                    .Label5 = IsBoolNullOrEmpty(dr("Label5"), False)
                    .RestrictDays = IsBoolNullOrEmpty(dr("RestrictDays"), False)
                    .Day1 = IsBoolNullOrEmpty(dr("Day1"), False)
                    .Day2 = IsBoolNullOrEmpty(dr("Day2"), False)
                    .Day3 = IsBoolNullOrEmpty(dr("Day3"), False)
                    .Day4 = IsBoolNullOrEmpty(dr("Day4"), False)
                    .Day5 = IsBoolNullOrEmpty(dr("Day5"), False)
                    .Day6 = IsBoolNullOrEmpty(dr("Day6"), False)
                    .Day7 = IsBoolNullOrEmpty(dr("Day7"), False)
                    .ButtonImageId = IsIntNullOrEmpty(dr("ButtonImageId"), 0)
                    .RecipeImageId = IsIntNullOrEmpty(dr("RecipeImageId"), 0)
                    .LoyaltyPointValue = IsIntNullOrEmpty(dr("LoyaltyPointValue"), 0)
                    .LoyaltyPointRedemption = IsIntNullOrEmpty(dr("LoyaltyPointRedemption"), 0)
                    .ExcludeFromSpecialPricing = IsBoolNullOrEmpty(dr("ExcludeFromSpecialPricing"), False)
                    .ExcludeFromEventPricing = IsBoolNullOrEmpty(dr("ExcludeFromEventPricing"), False)
                    .ExcludeFromDiscounts = IsBoolNullOrEmpty(dr("ExcludeFromDiscounts"), False)
                    .ERPID = IsStringNullOrEmpty(dr("ERPID"), String.Empty)
                    ' A missing time becomes midnight, taken from Date.MinValue, which gives a
                    ' TimeSpanOn of 00:00:00.
                    Dim onTime = IsDateNullOrEmpty(dr("TimeOn"), Date.MinValue.ToShortTimeString)
                    .TimeSpanOn = New TimeSpan(Microsoft.VisualBasic.DateAndTime.Hour(onTime), Microsoft.VisualBasic.DateAndTime.Minute(onTime), Microsoft.VisualBasic.DateAndTime.Second(onTime))
                    ' TimeSpanOn keeps the seconds but this text does not; a stored 14:30:45 gives
                    ' 14:30:45 there and a culture-formatted short time here, such as "2:30 PM".
                    .TimeOn = onTime.ToShortTimeString
                    Dim offTime = IsDateNullOrEmpty(dr("TimeOff"), Date.MinValue.ToShortTimeString)
                    .TimeSpanOff = New TimeSpan(Microsoft.VisualBasic.DateAndTime.Hour(offTime), Microsoft.VisualBasic.DateAndTime.Minute(offTime), Microsoft.VisualBasic.DateAndTime.Second(offTime))
                    .TimeOff = offTime.ToShortTimeString
                    .Availability = IsIntNullOrEmpty(dr("Availability"), 0)
                    .WebImageId = IsIntNullOrEmpty(dr("WebImageId"), 0)
                    ' These default button colors apply when the row gives none.
                    .dnButtonBackground = IsStringNullOrEmpty(dr("dnButtonBackground"), "DarkSlateGray")
                    .dnButtonImagePathFill = IsStringNullOrEmpty(dr("dnButtonImagePathFill"), "White")
                    .dnButtonForeground = IsStringNullOrEmpty(dr("dnButtonForeground"), "White")
                    .dnImageType = IsIntNullOrEmpty(dr("dnImageType"), 0)
                    .dnImagePathId = IsIntNullOrEmpty(dr("dnImagePathId"), 0)
                    ' A null value and any value of zero or less both end up as 3; for example 0
                    ' or -2 gives 3, while 5 stays 5.
                    Dim mgvr = IsIntNullOrEmpty(dr("ModifierGroupsVisibleRows"), 3)
                    .ModifierGroupsVisibleRows = If(mgvr > 0, mgvr, 3)
                    .RetailFavorite = IsBoolNullOrEmpty(dr("RetailFavorite"), False)
                    ' StoreId is read only in call-center mode; everywhere else it is set to 0.
                    If StartupParameters.IsCallCenter() Then
                        .StoreId = IsStringNullOrEmpty(dr("StoreId"), String.Empty)
                    Else
                        .StoreId = 0
                    End If
                End With
                menu.Add(M)
            End While

            command.Dispose()
            dr.Close()
            connection.Close()
            connection.Dispose()
            Return menu
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function
End Class
