/*
 * Maps one row of the EmployeeActionsLog table to an object through data-annotation attributes,
 * with EmployeeActionsLogId as the key. Every other column is nullable, so callers must handle
 * null for the user, action, ticket, station and timestamp.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the EmployeeActionsLog table.
    /// </summary>
    [Table("EmployeeActionsLog")]
    public class EmployeeActionsLog : INotifyPropertyChanged
    {
        [Key]
        public int EmployeeActionsLogId { get; set; }
        public int? UserId { get; set; }
        public int? ActionId { get; set; }
        public int? TicketId { get; set; }
        public int? PosStationId { get; set; }
        public DateTime? TimeDateStamp { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
