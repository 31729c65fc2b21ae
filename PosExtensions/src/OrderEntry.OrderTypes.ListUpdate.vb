' Reads order types from the OrderTypes table into OrderType objects for screens and settings, and
' writes an edited OrderType back through an Entity Framework context. OrderTypesList uses plain
' ADO.NET with a SqlDataReader. It maps each column by name through the IntOrDefault-style
' helpers, each given a fallback value, then fills the gratuity display text and filters rows for
' tablet terminals. UpdateOrderType attaches the given object as modified and saves it in one
' call. Both methods catch every exception, log it and return a failure value (Nothing or False)
' instead of throwing, so callers must check the result.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class OrderEntry
    ''' <summary>
    ''' The isCallCenter flag changes three things: the query keeps only CallCenterEnabled rows,
    ''' RewardsPrompt is not read and stays at its default, and StoreId comes from the row instead
    ''' of being blank. Nothing is returned only on failure; no matching rows gives an empty list.
    ''' </summary>
    Public Shared Async Function OrderTypesList(Optional isCallCenter As Boolean = False) As Task(Of IEnumerable(Of OrderType))
        Try
            Dim listItems = New List(Of OrderType)

            Dim sql As String

            ' Both queries sort by the OrderType name column, so the list order follows names, not
            ' ButtonPosition.
            If isCallCenter = False Then
                sql = "Select * From OrderTypes Order By OrderType"
            Else
                sql = "Select * From OrderTypes Where CallCenterEnabled = 1 Order By OrderType"
            End If

            Using conn = New SqlConnection(ConnectionString.ConnString(False))
                ' The connection opens synchronously; only the reader calls are awaited.
                conn.Open()

                Using command = New SqlCommand(sql, conn)
                    Using rdr = Await command.ExecuteReaderAsync

                        Do While Await rdr.ReadAsync
                            ' Columns are read by name, so a column missing from the table raises
                            ' an exception that the Catch turns into a Nothing result for the
                            ' whole list. Note the fallbacks that are not zero or False:
                            ' ShowMenuItems is True and the name is "-".
                            Dim item = New OrderType With
                            {
                                .OrderTypeId = IntOrDefault(rdr("OrderTypeId"), 0),
                                .OrderType1 = StringOrDefault(rdr("OrderType"), "-"),
                                .ButtonPosition = IntOrDefault(rdr("ButtonPosition"), 0),
                                .ButtonImageId = IntOrDefault(rdr("ButtonImageId"), 0),
                                .Disable = BoolOrDefault(rdr("Disable"), False),
                                .StartupCategories = IntOrDefault(rdr("StartupCategories"), 0),
                                .SurchargeType = IntOrDefault(rdr("SurchargeType"), 0),
                                .SurchargeText = StringOrDefault(rdr("SurchargeText"), ""),
                                .SurchargeAmount = DoubleOrDefault(rdr("SurchargeAmount"), 0),
                                .SurchargeTaxRateId = IntOrDefault(rdr("SurchargeTaxRateId"), 0),
                                .ChargeTakeoutContainers = BoolOrDefault(rdr("ChargeTakeoutContainers"), False),
                                .NonTaxable = BoolOrDefault(rdr("NonTaxable"), False),
                                .TaxInclusive = BoolOrDefault(rdr("TaxInclusive"), False),
                                .MandatoryGratuity = BoolOrDefault(rdr("MandatoryGratuity"), False),
                                .GratuityAmount = DoubleOrDefault(rdr("GratuityAmount"), 0),
                                .IncludeTaxInGratuityCalculation = BoolOrDefault(rdr("IncludeTaxInGratuityCalculation"), False),
                                .ExcludeDiscountFromMandatoryGratuity = BoolOrDefault(rdr("ExcludeDiscountFromMandatoryGratuity"), False),
                                .MinimumGuestsForGratuity = IntOrDefault(rdr("MinimumGuestsForGratuity"), 0),
                                .PrintSuggestedGratuities = BoolOrDefault(rdr("PrintSuggestedGratuities"), False),
                                .PrintBlockLettersTop = BoolOrDefault(rdr("PrintBlockLettersTop"), False),
                                .PrintBlockLettersBottom = BoolOrDefault(rdr("PrintBlockLettersBottom"), False),
                                .PrintBlockLettersRemoteTop = BoolOrDefault(rdr("PrintBlockLettersRemoteTop"), False),
                                .PrintBlockLettersRemoteBottom = BoolOrDefault(rdr("PrintBlockLettersRemoteBottom"), False),
                                .PrintLargeTicketIdAtBottom = BoolOrDefault(rdr("PrintLargeTicketIdAtBottom"), False),
                                .PrintTicketItemCount = BoolOrDefault(rdr("PrintTicketItemCount"), False),
                                .PrintLabels = BoolOrDefault(rdr("PrintLabels"), False),
                                .ShowMenuItems = BoolOrDefault(rdr("ShowMenuItems"), True),
                                .ShowRooms = BoolOrDefault(rdr("ShowRooms"), False),
                                .ShowGuestSelect = BoolOrDefault(rdr("ShowGuestSelect"), False),
                                .ShowCustomerInfo = BoolOrDefault(rdr("ShowCustomerInfo"), False),
                                .ShowDeliveryZones = BoolOrDefault(rdr("ShowDeliveryZones"), False),
                                .ShowPhoneNumber = BoolOrDefault(rdr("ShowPhoneNumber"), False),
                                .ForceBeverageSelection = BoolOrDefault(rdr("ForceBeverageSelection"), False),
                                .StayOnOrderEntryScreen = BoolOrDefault(rdr("StayOnOrderEntryScreen"), False),
                                .AutoPrintReceipt = BoolOrDefault(rdr("AutoPrintReceipt"), False),
                                .LoyaltyCardPrompt = BoolOrDefault(rdr("LoyaltyCardPrompt"), False)
                            }

                            ' RewardsPrompt is read only for non-call-center lists.
                            If isCallCenter = False Then
                                item.RewardsPrompt = BoolOrDefault(rdr("RewardsPrompt"), False)
                            End If

                            item.QSCustomerNamePrompt = BoolOrDefault(rdr("QSCustomerNamePrompt"), False)
                            item.BarMenuTaxIncluded = BoolOrDefault(rdr("BarMenuTaxIncluded"), False)
                            item.RemoteDisplayColor = StringOrDefault(rdr("RemoteDisplayColor"), "Black")
                            item.RemoteDisplayTextColor = StringOrDefault(rdr("RemoteDisplayTextColor"), "Black")
                            ' Unlike the other integer columns, DefaultMenuCategoryId falls back
                            ' to 1, and IncludeInMinimumTipDeclaration falls back to True.
                            item.DefaultMenuCategoryId = IntOrDefault(rdr("DefaultMenuCategoryId"), 1)
                            item.GuestAssignmentEnabled = BoolOrDefault(rdr("GuestAssignmentEnabled"), False)
                            item.SRMCounterMode = BoolOrDefault(rdr("SRMCounterMode"), False)
                            item.IncludeInMinimumTipDeclaration = BoolOrDefault(rdr("IncludeInMinimumTipDeclaration"), True)
                            item.UseExactChangeForCash = BoolOrDefault(rdr("UseExactChangeForCash"), False)


                            ' GratuityAmount is held as a fraction and shown as a percent. For
                            ' example, GratuityAmount 0.18 with MinimumGuestsForGratuity 6 gives
                            ' "18%" and "6 GUESTS", and the two Boolean options show as "YES" or
                            ' "NO".
                            If item.MandatoryGratuity = True Then
                                item.GratuityAmountPercentText = (item.GratuityAmount * 100).ToString & "%"
                                item.GratuityMinimumGuestText = item.MinimumGuestsForGratuity.ToString & " GUESTS"
                                item.IncludeTaxInGratuityCalculationText = If(item.IncludeTaxInGratuityCalculation, "YES", "NO")
                                item.ExcludeDiscountFromMandatoryGratuityText = If(item.ExcludeDiscountFromMandatoryGratuity, "YES", "NO")
                            Else
                                ' When gratuity is off, the percent column reads "NONE (DISABLED)"
                                ' and the other three show "*" placeholders, whatever values are
                                ' stored.
                                item.GratuityAmountPercentText = "NONE (DISABLED)"
                                item.GratuityMinimumGuestText = "*"
                                item.IncludeTaxInGratuityCalculationText = "*"
                                item.ExcludeDiscountFromMandatoryGratuityText = "*"
                            End If

                            If isCallCenter = True Then
                                ' Only the call-center query reads StoreId; otherwise it is set to
                                ' an empty string, not left as Nothing.
                                item.StoreId = StringOrDefault(rdr("StoreId"), String.Empty)
                            Else
                                item.StoreId = ""
                            End If

                            item.CallCenterEnabled = BoolOrDefault(rdr("CallCenterEnabled"), False)

                            ' On a tablet POS, order types with ShowPhoneNumber set are left out
                            ' of the list. Other terminals get every row the query returned.
                            If StartupParameters.IsTabletPos() Then
                                If Not item.ShowPhoneNumber Then
                                    listItems.Add(item)
                                End If
                            Else
                                listItems.Add(item)
                            End If

                        Loop

                        ' The enclosing Using blocks dispose these objects again when they exit. A
                        ' second dispose has no further effect.
                        command.Dispose()
                        rdr.Close()
                        conn.Close()
                        conn.Dispose()
                    End Using
                End Using
            End Using

            Return listItems

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The passed object is attached to a new context and marked Modified, so SaveChanges sends an
    ''' UPDATE of all its mapped columns, matched on its key, with no read first. Any failure
    ''' returns False, including the Entity Framework concurrency error raised when no row matches
    ''' the key.
    ''' </summary>
    Public Shared Async Function UpdateOrderType(orderType As OrderType) As Task(Of Boolean)
        Try
            Using db = New AppDBContext
                db.Entry(orderType).State = EntityState.Modified

                ' The save is awaited inside the Using block so the context is not disposed while
                ' the save is still running.
                Await db.SaveChangesAsync

            End Using

            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
