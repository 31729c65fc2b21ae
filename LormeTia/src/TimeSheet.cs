/*
 * Maps a shift onto the TimeSheet table, keyed by TimeSheetId. The mapped columns hold the shift's
 * start and end, the user, pay, overtime, bank and gratuity figures. All of them are nullable, so
 * an unrecorded value reads as null. The text members are display strings kept out of the table.
 * The breaks are tied to a shift through TimeSheetBreak.TimeSheetId rather than read with the row.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the TimeSheet table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("TimeSheet")]
    public class TimeSheet : INotifyPropertyChanged
    {
        [Key]
        public int TimeSheetId { get; set; }
        public double? HourlyPay { get; set; }
        public double? OTHours1 { get; set; }
        public double? OTHours2 { get; set; }
        public double? LaborCost { get; set; }
        public double? TipableSales { get; set; }
        public int? CashDrawerId { get; set; }
        [NotMapped]
        public string CashTipsText { get; set; }
        [NotMapped]
        public string ClockInText { get; set; }
        [NotMapped]
        public string ClockOutText { get; set; }
        [NotMapped]
        public string DurationText { get; set; }
        public double? EndBank { get; set; }
        public double? GratuitiesCash { get; set; }
        public double? GratuitiesNonCash { get; set; }
        public bool? HouseBank { get; set; }
        public bool? IsClockedOut { get; set; }
        [NotMapped]
        public string LaborCostText { get; set; }
        public int? PayType { get; set; }
        public int? PermissionId { get; set; }
        [NotMapped]
        public string PermissionText { get; set; }
        public DateTime? ShiftEnd { get; set; }
        public DateTime? ShiftStart { get; set; }
        public double? StartBank { get; set; }
        public string ThirdPartyId { get; set; }
        [NotMapped]
        public List<TimeSheetBreak> TimeSheetBreaks { get; set; }
        public bool? UseBank { get; set; }
        public int? UserId { get; set; }
        [NotMapped]
        public string UserNameText { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
