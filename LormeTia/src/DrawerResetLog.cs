/*
 * Maps a drawer reset row that links a business day log and a user by id and holds a text report.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the DrawerResetLog table.
    /// </summary>
    [Table("DrawerResetLog")]
    public class DrawerResetLog : INotifyPropertyChanged
    {
        [Key]
        public int DrawerResetId { get; set; }
        public int? BusinessDayLogId { get; set; }
        /// <summary>
        /// TextReport has no StringLength, so no length limit is declared for it.
        /// </summary>
        public string TextReport { get; set; }
        public int? UserId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
