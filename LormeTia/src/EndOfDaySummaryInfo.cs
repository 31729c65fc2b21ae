/*
 * Carries one past end-of-day record for display, holding a timestamp, the stored report and
 * notes, and a Void flag. The log, user, weather, temperature and special-event ids each travel
 * beside a text form.
 */
using System;

namespace LormeTia
{
    public class EndOfDaySummaryInfo
    {
        public string DateTimeText { get; set; }

        public string HistoricalNotes { get; set; }

        public string HistoricalNotesText { get; set; }

        public int LogId { get; set; }

        public string LogIDText { get; set; }

        public int SpecialEventId { get; set; }

        public string SpecialEventText { get; set; }

        public int TemperatureID { get; set; }

        public string TemperatureText { get; set; }

        public string TextReport { get; set; }

        public DateTime TimeDateStamp { get; set; }

        public int UserId { get; set; }

        public string UserNameText { get; set; }

        public bool Void { get; set; }

        public int WeatherImageId { get; set; }

        public string WeatherText { get; set; }
    }
}
