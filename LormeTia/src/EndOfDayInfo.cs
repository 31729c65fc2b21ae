/*
 * Holds the figures and screen state for one end-of-day close. It carries money totals and counts
 * for orders, refunds and voids, along with the report and notes text. Flags show or hide the
 * end-of-day button, the disabled message, the weather display and the weather, temperature,
 * special-event and notes confirmations. Weather, temperature and special event each appear as a
 * numeric id beside describing text. The constructor prepares the drawer-reset holder with an
 * empty pair list, so callers can add station/drawer pairs at once.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using SettingsHelpers;

namespace LormeTia
{
    public class EndOfDayInfo : INotifyPropertyChanged
    {
        public double CashPaidOut { get; set; }

        public double DeliveryChargesTotal { get; set; }

        public double DiscountsTotal { get; set; }

        /// <summary>
        /// The constructor creates this with an empty PosStationCashDrawerId list, so it is
        /// non-null after construction unless that step throws.
        /// </summary>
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

        public EndOfDayInfo()
        {
            try
            {
                // Ids start at zero, and every confirmation panel and the weather display start
                // hidden.
                WeatherImageId = 0;
                TemperatureID = 0;
                SpecialEventId = 0;
                DrawerResetRequiredInfo = new EndOfDayDrawerResetRequiredInfo();
                // Giving the new holder an empty list lets callers add station/drawer pairs
                // without a null check.
                DrawerResetRequiredInfo.PosStationCashDrawerId = new List<PosStationCashDrawerIdPair>();
                WeatherVisible = false;
                WeatherConfirmationVisible = false;
                TemperatureConfirmationVisible = false;
                SpecialEventConfirmationVisible = false;
            }
            catch (Exception e)
            {
                // Any exception during setup is logged and swallowed, so the constructor does not
                // throw; assignments after the failing step keep their defaults.
                ErrorLog.WriteErrorLog(e);
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
