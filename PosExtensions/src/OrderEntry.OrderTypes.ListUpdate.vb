Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class OrderEntry
    ''' <summary>
    ''' Returns order types sorted by name, or only call-center-enabled ones when isCallCenter is
    ''' True. An empty table yields an empty list, but any error is logged and yields Nothing, so
    ''' callers must check for Nothing.
    ''' </summary>
    Public Shared Async Function OrderTypesList(Optional isCallCenter As Boolean = False) As Task(Of IEnumerable(Of OrderType))
        Try
            Dim listItems = New List(Of OrderType)

            Dim sql As String

            If isCallCenter = False Then
                sql = "Select * From OrderTypes Order By OrderType"
            Else
                sql = "Select * From OrderTypes Where CallCenterEnabled = 1 Order By OrderType"
            End If

            Dim conn = New SqlConnection(ConnectionString.ConnString(False))
            conn.Open()

            Dim command = New SqlCommand(sql, conn)
            Dim rdr = Await command.ExecuteReaderAsync

            Do While Await rdr.ReadAsync
                ' Each helper returns the given default when the column is NULL or empty, e.g. a
                ' nameless order type shows as "-".
                Dim item = New OrderType With
                {
                    .OrderTypeId = IsIntNullOrEmpty(rdr("OrderTypeId"), 0),
                    .OrderType1 = IsStringNullOrEmpty(rdr("OrderType"), "-"),
                    .ButtonPosition = IsIntNullOrEmpty(rdr("ButtonPosition"), 0),
                    .ButtonImageId = IsIntNullOrEmpty(rdr("ButtonImageId"), 0),
                    .Disable = IsBoolNullOrEmpty(rdr("Disable"), False),
                    .StartupCategories = IsIntNullOrEmpty(rdr("StartupCategories"), 0),
                    .SurchargeType = IsIntNullOrEmpty(rdr("SurchargeType"), 0),
                    .SurchargeText = IsStringNullOrEmpty(rdr("SurchargeText"), ""),
                    .SurchargeAmount = IsDoubleNullOrEmpty(rdr("SurchargeAmount"), 0),
                    .SurchargeTaxRateId = IsIntNullOrEmpty(rdr("SurchargeTaxRateId"), 0),
                    .ChargeTakeoutContainers = IsBoolNullOrEmpty(rdr("ChargeTakeoutContainers"), False),
                    .NonTaxable = IsBoolNullOrEmpty(rdr("NonTaxable"), False),
                    .TaxInclusive = IsBoolNullOrEmpty(rdr("TaxInclusive"), False),
                    .MandatoryGratuity = IsBoolNullOrEmpty(rdr("MandatoryGratuity"), False),
                    .GratuityAmount = IsDoubleNullOrEmpty(rdr("GratuityAmount"), 0),
                    .IncludeTaxInGratuityCalculation = IsBoolNullOrEmpty(rdr("IncludeTaxInGratuityCalculation"), False),
                    .ExcludeDiscountFromMandatoryGratuity = IsBoolNullOrEmpty(rdr("ExcludeDiscountFromMandatoryGratuity"), False),
                    .MinimumGuestsForGratuity = IsIntNullOrEmpty(rdr("MinimumGuestsForGratuity"), 0),
                    .PrintSuggestedGratuities = IsBoolNullOrEmpty(rdr("PrintSuggestedGratuities"), False),
                    .PrintBlockLettersTop = IsBoolNullOrEmpty(rdr("PrintBlockLettersTop"), False),
                    .PrintBlockLettersBottom = IsBoolNullOrEmpty(rdr("PrintBlockLettersBottom"), False),
                    .PrintBlockLettersRemoteTop = IsBoolNullOrEmpty(rdr("PrintBlockLettersRemoteTop"), False),
                    .PrintBlockLettersRemoteBottom = IsBoolNullOrEmpty(rdr("PrintBlockLettersRemoteBottom"), False),
                    .PrintLargeTicketIdAtBottom = IsBoolNullOrEmpty(rdr("PrintLargeTicketIdAtBottom"), False),
                    .PrintTicketItemCount = IsBoolNullOrEmpty(rdr("PrintTicketItemCount"), False),
                    .PrintLabels = IsBoolNullOrEmpty(rdr("PrintLabels"), False),
                    .ShowMenuItems = IsBoolNullOrEmpty(rdr("ShowMenuItems"), True),
                    .ShowRooms = IsBoolNullOrEmpty(rdr("ShowRooms"), False),
                    .ShowGuestSelect = IsBoolNullOrEmpty(rdr("ShowGuestSelect"), False),
                    .ShowCustomerInfo = IsBoolNullOrEmpty(rdr("ShowCustomerInfo"), False),
                    .ShowDeliveryZones = IsBoolNullOrEmpty(rdr("ShowDeliveryZones"), False),
                    .ShowPhoneNumber = IsBoolNullOrEmpty(rdr("ShowPhoneNumber"), False),
                    .ForceBeverageSelection = IsBoolNullOrEmpty(rdr("ForceBeverageSelection"), False),
                    .StayOnOrderEntryScreen = IsBoolNullOrEmpty(rdr("StayOnOrderEntryScreen"), False),
                    .AutoPrintReceipt = IsBoolNullOrEmpty(rdr("AutoPrintReceipt"), False),
                    .LoyaltyCardPrompt = IsBoolNullOrEmpty(rdr("LoyaltyCardPrompt"), False)
                }

                ' RewardsPrompt is read only outside call-center mode, so call-center items keep
                ' the property's default.
                If isCallCenter = False Then
                    item.RewardsPrompt = IsBoolNullOrEmpty(rdr("RewardsPrompt"), False)
                End If

                item.QSCustomerNamePrompt = IsBoolNullOrEmpty(rdr("QSCustomerNamePrompt"), False)
                item.BarMenuTaxIncluded = IsBoolNullOrEmpty(rdr("BarMenuTaxIncluded"), False)
                item.RemoteDisplayColor = IsStringNullOrEmpty(rdr("RemoteDisplayColor"), "Black")
                item.RemoteDisplayTextColor = IsStringNullOrEmpty(rdr("RemoteDisplayTextColor"), "Black")
                ' A missing default category falls back to 1 rather than 0, unlike the other ids.
                item.DefaultMenuCategoryId = IsIntNullOrEmpty(rdr("DefaultMenuCategoryId"), 1)
                item.GuestAssignmentEnabled = IsBoolNullOrEmpty(rdr("GuestAssignmentEnabled"), False)
                item.SRMCounterMode = IsBoolNullOrEmpty(rdr("SRMCounterMode"), False)
                ' This flag defaults to True, so an order type with no value still counts toward
                ' the minimum tip declaration.
                item.IncludeInMinimumTipDeclaration = IsBoolNullOrEmpty(rdr("IncludeInMinimumTipDeclaration"), True)
                item.UseExactChangeForCash = IsBoolNullOrEmpty(rdr("UseExactChangeForCash"), False)


                ' The display texts depend only on MandatoryGratuity; when it is off, the stored
                ' amount and guest minimum are replaced by placeholders.
                If item.MandatoryGratuity = True Then
                    ' GratuityAmount is held as a fraction, e.g. 0.25 displays as "25%".
                    item.GratuityAmountPercentText = (item.GratuityAmount * 100).ToString & "%"
                    item.GratuityMinimumGuestText = item.MinimumGuestsForGratuity.ToString & " GUESTS"
                    item.IncludeTaxInGratuityCalculationText = If(item.IncludeTaxInGratuityCalculation, "YES", "NO")
                    item.ExcludeDiscountFromMandatoryGratuityText = If(item.ExcludeDiscountFromMandatoryGratuity, "YES", "NO")
                Else
                    item.GratuityAmountPercentText = "NONE (DISABLED)"
                    item.GratuityMinimumGuestText = "*"
                    item.IncludeTaxInGratuityCalculationText = "*"
                    item.ExcludeDiscountFromMandatoryGratuityText = "*"
                End If

                ' StoreId is read only for call-center lists; other lists always get an empty
                ' string.
                If isCallCenter = True Then
                    item.StoreId = IsStringNullOrEmpty(rdr("StoreId"), String.Empty)
                Else
                    item.StoreId = ""
                End If

                item.CallCenterEnabled = IsBoolNullOrEmpty(rdr("CallCenterEnabled"), False)

                ' On a tablet, order types that show a phone number are left out of the list.
                If StartupParameters.IsTabletPos() Then
                    If Not item.ShowPhoneNumber Then
                        listItems.Add(item)
                    End If
                Else
                    listItems.Add(item)
                End If

            Loop

            command.Dispose()
            rdr.Close()
            conn.Close()
            conn.Dispose()

            Return listItems

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Marks the whole entity as modified, so every mapped column is written from the passed
    ''' object, not just the changed ones. Its key must match an existing row. Returns False after
    ''' logging on any failure.
    ''' </summary>
    Public Shared Async Function UpdateOrderType(orderType As OrderType) As Task(Of Boolean)
        Try
            Using db = New AppDBContext
                db.Entry(orderType).State = EntityState.Modified

                Await db.SaveChangesAsync

            End Using

            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
