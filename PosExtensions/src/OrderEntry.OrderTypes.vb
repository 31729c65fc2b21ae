' Loads one order type row from the OrderTypes table by id through a direct SqlClient query and
' maps its columns onto an OrderType object. Nullable columns go through Common.DbHelpers with
' per-column defaults, while the rest are assigned straight from the reader. After mapping,
' display texts for the mandatory-gratuity settings are derived from the loaded values. Errors are
' logged and give a Nothing result, whereas an id with no matching row gives a freshly constructed
' OrderType.
Imports LormeTia
Imports SettingsHelpers

Partial Public Class OrderEntry

    Public Shared Async Function GetOrderType(orderTypeId As Integer) As Task(Of OrderType)

        ' Declared outside the Try so the Finally block can dispose the connection whether the
        ' query succeeds or throws.
        Dim cn As SqlClient.SqlConnection = Nothing
        Try
            Dim st As String
            Dim thisOrderType As New OrderType
            Dim tr As SqlClient.SqlDataReader
            st = "Select * From OrderTypes Where OrderTypeId = @OrderTypeId Order By OrderType"
            cn = New SqlClient.SqlConnection(ConnectionString.ConnString(False))
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand(st, cn)
            ' The id is bound as a parameter rather than concatenated into the SQL text.
            cmd.Parameters.AddWithValue("@OrderTypeId", orderTypeId)
            tr = Await cmd.ExecuteReaderAsync
            ' Each row read overwrites the same object, so with several matches the last one wins;
            ' with none, the loop body never runs and the default OrderType is returned.
            Do While Await tr.ReadAsync
                ' Columns assigned without a DbHelpers wrapper must hold a value: converting
                ' DBNull to the typed property throws, which lands in the Catch and makes the
                ' whole call return Nothing.
                thisOrderType.OrderTypeId = tr("OrderTypeId")
                thisOrderType.OrderType1 = tr("OrderType")
                thisOrderType.ButtonPosition = tr("ButtonPosition")
                thisOrderType.ButtonImageId = tr("ButtonImageId")
                ' The wrapped reads substitute the given default when the column is null, e.g. a
                ' null SurchargeAmount becomes 0.
                thisOrderType.Disable = Common.DbHelpers.BoolOrDefault(tr("Disable"), False)
                thisOrderType.StartupCategories = tr("StartupCategories")
                thisOrderType.SurchargeType = tr("SurchargeType")
                thisOrderType.SurchargeText = tr("SurchargeText")
                thisOrderType.SurchargeAmount = Common.DbHelpers.DoubleOrDefault(tr("SurchargeAmount"), 0)
                thisOrderType.SurchargeTaxRateId = Common.DbHelpers.IntOrDefault(tr("SurchargeTaxRateId"), 0)
                thisOrderType.ChargeTakeoutContainers = tr("ChargeTakeoutContainers")
                thisOrderType.NonTaxable = Common.DbHelpers.BoolOrDefault(tr("NonTaxable"), False)
                thisOrderType.TaxInclusive = Common.DbHelpers.BoolOrDefault(tr("TaxInclusive"), False)
                thisOrderType.MandatoryGratuity = Common.DbHelpers.BoolOrDefault(tr("MandatoryGratuity"), False)
                thisOrderType.GratuityAmount = Common.DbHelpers.DoubleOrDefault(tr("GratuityAmount"), 0)
                thisOrderType.IncludeTaxInGratuityCalculation = Common.DbHelpers.BoolOrDefault(tr("IncludeTaxInGratuityCalculation"), False)
                thisOrderType.ExcludeDiscountFromMandatoryGratuity = Common.DbHelpers.BoolOrDefault(tr("ExcludeDiscountFromMandatoryGratuity"), False)
                thisOrderType.MinimumGuestsForGratuity = tr("MinimumGuestsForGratuity")
                thisOrderType.PrintSuggestedGratuities = tr("PrintSuggestedGratuities")
                thisOrderType.PrintBlockLettersTop = tr("PrintBlockLettersTop")
                thisOrderType.PrintBlockLettersBottom = tr("PrintBlockLettersBottom")
                thisOrderType.PrintBlockLettersRemoteTop = tr("PrintBlockLettersRemoteTop")
                thisOrderType.PrintBlockLettersRemoteBottom = tr("PrintBlockLettersRemoteBottom")
                thisOrderType.PrintLargeTicketIdAtBottom = tr("PrintLargeTicketIdAtBottom")
                thisOrderType.PrintTicketItemCount = tr("PrintTicketItemCount")
                thisOrderType.PrintLabels = tr("PrintLabels")
                thisOrderType.ShowRooms = tr("ShowRooms")
                thisOrderType.ShowGuestSelect = tr("ShowGuestSelect")
                thisOrderType.ShowCustomerInfo = tr("ShowCustomerInfo")
                thisOrderType.ShowDeliveryZones = tr("ShowDeliveryZones")
                thisOrderType.ShowPhoneNumber = tr("ShowPhoneNumber")
                thisOrderType.ForceBeverageSelection = Common.DbHelpers.BoolOrDefault(tr("ForceBeverageSelection"), False)
                thisOrderType.StayOnOrderEntryScreen = tr("StayOnOrderEntryScreen")
                thisOrderType.AutoPrintReceipt = tr("AutoPrintReceipt")
                thisOrderType.LoyaltyCardPrompt = tr("LoyaltyCardPrompt")
                ' In call-center mode RewardsPrompt is not read, so it keeps whatever value a new
                ' OrderType starts with.
                If Not StartupParameters.IsCallCenter Then
                    thisOrderType.RewardsPrompt = Common.DbHelpers.BoolOrDefault(tr("RewardsPrompt"), False)
                End If

                thisOrderType.QSCustomerNamePrompt = Common.DbHelpers.BoolOrDefault(tr("QSCustomerNamePrompt"), False)
                thisOrderType.BarMenuTaxIncluded = Common.DbHelpers.BoolOrDefault(tr("BarMenuTaxIncluded"), False)
                ' Both display colors fall back to "Black" and the default menu category to 1 when
                ' their columns are null.
                thisOrderType.RemoteDisplayColor = Common.DbHelpers.StringOrDefault(tr("RemoteDisplayColor"), "Black")
                thisOrderType.RemoteDisplayTextColor = Common.DbHelpers.StringOrDefault(tr("RemoteDisplayTextColor"), "Black")
                thisOrderType.DefaultMenuCategoryId = Common.DbHelpers.IntOrDefault(tr("DefaultMenuCategoryId"), 1)
                thisOrderType.GuestAssignmentEnabled = Common.DbHelpers.BoolOrDefault(tr("GuestAssignmentEnabled"), False)
                ' This second read of IncludeTaxInGratuityCalculation replaces the earlier one, so
                ' a null column ends as True, and that final value feeds the YES/NO text below.
                thisOrderType.IncludeTaxInGratuityCalculation = Common.DbHelpers.BoolOrDefault(tr("IncludeTaxInGratuityCalculation"), True)
                thisOrderType.IncludeInMinimumTipDeclaration = Common.DbHelpers.BoolOrDefault(tr("IncludeInMinimumTipDeclaration"), True)
                thisOrderType.SRMCounterMode = Common.DbHelpers.BoolOrDefault(tr("SRMCounterMode"), True)
                thisOrderType.UseExactChangeForCash = Common.DbHelpers.BoolOrDefault(tr("UseExactChangeForCash"), False)
                thisOrderType.CallCenterEnabled = Common.DbHelpers.BoolOrDefault(tr("CallCenterEnabled"), True)

                ' Only an enabled mandatory gratuity gets real texts: GratuityAmount 0.25 with
                ' MinimumGuestsForGratuity 4 gives "25%" and "4 GUESTS"; otherwise placeholders
                ' are shown.
                If thisOrderType.MandatoryGratuity Then
                    thisOrderType.GratuityAmountPercentText = (thisOrderType.GratuityAmount * 100).ToString & "%"
                    thisOrderType.GratuityMinimumGuestText = thisOrderType.MinimumGuestsForGratuity.ToString & " GUESTS"
                    thisOrderType.IncludeTaxInGratuityCalculationText = If(thisOrderType.IncludeTaxInGratuityCalculation, "YES", "NO")
                    thisOrderType.ExcludeDiscountFromMandatoryGratuityText = If(thisOrderType.ExcludeDiscountFromMandatoryGratuity, "YES", "NO")
                Else
                    thisOrderType.GratuityAmountPercentText = "NONE (DISABLED)"
                    thisOrderType.GratuityMinimumGuestText = "*"
                    thisOrderType.IncludeTaxInGratuityCalculationText = "*"
                    thisOrderType.ExcludeDiscountFromMandatoryGratuityText = "*"
                End If

            Loop
            ' On success the reader, command and connection are released here; the Finally still
            ' runs afterwards and disposes the connection again.
            cmd.Dispose()
            tr.Close()
            cn.Close()
            cn.Dispose()
            Return thisOrderType
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetOrderType")
            ' Nothing signals a failure, distinct from the empty object returned when the id
            ' matches no row.
            Return Nothing
        Finally
            If cn IsNot Nothing Then cn.Dispose()
        End Try

    End Function

End Class
