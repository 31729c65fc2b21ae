/*
 * Holds the figures and on-screen state of an end-of-day dashboard: order, refund, void and charge
 * totals, weather, temperature and special-event choices, notes, report text, and cash drawers
 * that need resetting. The constructor sets the selection IDs to zero, hides the weather and
 * confirmation panels, and gives the drawer-reset info an empty list, so consumers can read it or
 * add to it straight away.
 */
namespace LormeTia;

using System;
using System.Collections.Generic;
using PropertyChanged;

/// <summary>
/// The PropertyChanged weaver adds INotifyPropertyChanged and raises change notifications from each
/// auto-property setter, so bound views refresh when values are assigned.
/// </summary>
[AddINotifyPropertyChangedInterface]
public class DashboardInfo
{
    public DashboardInfo()
    {
        // Any exception here is logged and not rethrown, so construction still returns an object
        // even if a step fails.
        try
        {
            WeatherImageId = 0;
            TemperatureID = 0;
            SpecialEventId = 0;
            DrawerResetRequiredInfo = new EndOfDayDrawerResetRequiredInfo();
            // The list is created empty rather than left null, so callers can add station and
            // drawer pairs without a null check.
            DrawerResetRequiredInfo.PosStationCashDrawerId = new List<PosStationCashDrawerIdPair>();

            WeatherVisible = false;
            WeatherConfirmationVisible = false;
            TemperatureConfirmationVisible = false;
            SpecialEventConfirmationVisible = false;
        }
        catch (Exception ex)
        {
            SettingsHelpers.ErrorLog.WriteErrorLog(ex);
        }
    }

    public double CashPaidOut { get; set; }

    public double DeliveryChargesTotal { get; set; }

    public double DiscountsTotal { get; set; }

    public EndOfDayDrawerResetRequiredInfo DrawerResetRequiredInfo { get; set; }

    public bool EndOfDayButtonVisible { get; set; }

    public string EndOfDayDisabledMessageText { get; set; }

    public bool EndOfDayDisabledMessageVisible { get; set; }

    public int EndOfDayID { get; set; }

    public string EndOfDayNotes { get; set; }

    public string EndOfDayReport { get; set; }

    public double GrandTotal { get; set; }

    public double GratuitiesTotal { get; set; }

    public string LastEndOfDay { get; set; }

    public int ManagerID { get; set; }

    public bool NotesConfirmationVisible { get; set; }

    public int OpenOrdersCount { get; set; }

    public double OpenOrdersTotal { get; set; }

    public int OpenPreAuthCount { get; set; }

    public int OrdersCount { get; set; }

    public int OrdersSettledCount { get; set; }

    public double OrdersSubtotal { get; set; }

    public double OrdersTax { get; set; }

    public int RefundsCount { get; set; }

    public double RefundsTotal { get; set; }

    public bool SpecialEventConfirmationVisible { get; set; }

    public string SpecialEventDescription { get; set; }

    public int SpecialEventId { get; set; }

    public double SurchargesTotal { get; set; }

    public bool TemperatureConfirmationVisible { get; set; }

    public int TemperatureID { get; set; }

    public string TemperatureIDText { get; set; }

    public int TransactionCount { get; set; }

    public int VoidsCount { get; set; }

    public double VoidsTotal { get; set; }

    public bool WeatherConfirmationVisible { get; set; }

    public string WeatherImageDescription { get; set; }

    public int WeatherImageId { get; set; }

    public string WeatherImagePathData { get; set; }

    public bool WeatherVisible { get; set; }
}
