/*
 * Maps one row of the PrepTicketLog table for Entity Framework, linking a ticket to text, a
 * printer id, a reprint count and a timestamp.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the PrepTicketLog table.
    /// </summary>
    [Table("PrepTicketLog")]
    public class PrepTicketLog : INotifyPropertyChanged
    {
        [Key]
        public int PrepTicketId { get; set; }
        public int? TicketId { get; set; }
        public string PrepText { get; set; }
        public int? PrepPrinterId { get; set; }
        /// <summary>
        /// Nullable, so an unset count reads as null rather than 0, and null + 1 stays null in C#;
        /// use ?? 0 before adding.
        /// </summary>
        public int? ReprintCount { get; set; }
        public DateTime? TimeDateStamp { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
