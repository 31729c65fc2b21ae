/*
 * Maps one row of the Schedule table, holding the user, the permission, the shift id, the date,
 * the start and end times, the hourly pay and notes. The NotMapped *Text members are in-memory
 * display strings that are never saved or loaded.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Schedule table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("Schedule")]
    public class Schedule : INotifyPropertyChanged
    {
        [Key]
        public int ScheduleId { get; set; }
        public double? HourlyPay { get; set; }
        public DateTime? EndTime { get; set; }
        /// <summary>
        /// HoursText and LaborCostText have no backing columns. They stay null unless the code that
        /// reads the row sets them.
        /// </summary>
        [NotMapped]
        public string HoursText { get; set; }
        [NotMapped]
        public string LaborCostText { get; set; }
        public string Notes { get; set; }
        /// <summary>
        /// NotesText is separate from the mapped Notes column, so setting one does not change the
        /// other.
        /// </summary>
        [NotMapped]
        public string NotesText { get; set; }
        public int? PermissionId { get; set; }
        [NotMapped]
        public string PermissionText { get; set; }
        /// <summary>
        /// SchDate, StartTime and EndTime are three independent nullable DateTime columns. Nothing
        /// here keeps them consistent with each other.
        /// </summary>
        public DateTime? SchDate { get; set; }
        [NotMapped]
        public string ShiftDescriptionText { get; set; }
        [NotMapped]
        public string ShiftDurationText { get; set; }
        public int? ShiftId { get; set; }
        public DateTime? StartTime { get; set; }
        public int? UserId { get; set; }
        [NotMapped]
        public string UserNameText { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
