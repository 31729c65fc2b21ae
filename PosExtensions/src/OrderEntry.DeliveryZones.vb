' Loads every row of DeliveryZones into DeliveryZone objects, filling in defaults wherever a
' column is null or not numeric. Rows come back in whatever order the database returns, since no
' ordering is requested. Callers get the full list, which is empty when the table is, or Nothing
' after an error is logged.
Imports System.Data.SqlClient
Imports LormeTia
Imports PosExtensions.Common
Imports SettingsHelpers

Partial Public Class OrderEntry


    ''' <summary>
    ''' Used to get a list of delivery zones
    ''' </summary>
    ''' <returns></returns>
    Public Shared Async Function DeliveryZonesList() As Task(Of IEnumerable(Of DeliveryZone))
        Try

            Dim AllDeliveryZones As New List(Of DeliveryZone)

            Dim SelectCommand As String = "Select * From DeliveryZones"
            Using oCn As New SqlConnection(SettingsHelpers.ConnectionString.ConnString())
                oCn.Open()
                Dim oCm As New SqlCommand(SelectCommand, oCn)
                Using oRd As SqlDataReader = Await oCm.ExecuteReaderAsync
                    While Await oRd.ReadAsync
                        Dim DeliveryZoneItem As New DeliveryZone

                        With DeliveryZoneItem
                            .DeliveryZoneId = oRd.Item("DeliveryZoneId")
                            .ButtonPosition = oRd.Item("ButtonPosition")
                            ' A null name becomes "DELIVERY ZONE", a null description falls back
                            ' to that name, and the display text copies the description, so a row
                            ' with both null shows "DELIVERY ZONE".
                            .ZoneName = DbHelpers.StringOrDefault(oRd.Item("ZoneName"), "DELIVERY ZONE")
                            .ZoneDescription = DbHelpers.StringOrDefault(oRd.Item("ZoneDescription"), .ZoneName)
                            .ZoneNameDisplay = .ZoneDescription
                            ' IsNumeric is False for DBNull, so a null charge gives 0 and a null
                            ' tax rate gives the Short 5.
                            .ZoneCharge = If(IsNumeric(oRd.Item("ZoneCharge")), oRd.Item("ZoneCharge"), 0R)
                            .TaxRateId = If(IsNumeric(oRd.Item("TaxRateId")), oRd.Item("TaxRateId"), 5S)
                            .Disable = oRd.Item("Disable")
                            .FreeLimit = DbHelpers.DoubleOrDefault(oRd.Item("FreeLimit"))

                            ' StoreId is read only in call-center mode; otherwise every zone gets
                            ' 0.
                            If SettingsHelpers.StartupParameters.IsCallCenter Then
                                .StoreId = DbHelpers.StringOrDefault(oRd.Item("StoreId"))
                            Else
                                .StoreId = 0
                            End If

                        End With

                        AllDeliveryZones.Add(DeliveryZoneItem)
                    End While

                    oCm.Dispose()

                    oRd.Close()
                    oCn.Close()
                    oCn.Dispose()

                    Return AllDeliveryZones
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try
    End Function



End Class
