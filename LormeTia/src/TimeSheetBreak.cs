/*
 * Maps a break with nullable start and end times onto the TimeSheetBreaks table, keyed by BreakId;
 * its nullable TimeSheetId holds the key of a TimeSheet row.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the TimeSheetBreaks table.
    /// </summary>
    [Table("TimeSheetBreaks")]
    public class TimeSheetBreak : INotifyPropertyChanged
    {
        [Key]
        public int BreakId { get; set; }
        public DateTime? BreakEnd { get; set; }
        public DateTime? BreakStart { get; set; }
        public int? TimeSheetId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
