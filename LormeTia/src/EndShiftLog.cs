/*
 * Maps one row of the EndShiftLog table, with EndShiftLogID as the key. Every other column is
 * nullable, so flags such as IsDriver, Archived and DrawerReset can be null as well as true or
 * false, and callers must choose how to treat null.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the EndShiftLog table.
    /// </summary>
    [Table("EndShiftLog")]
    public class EndShiftLog : INotifyPropertyChanged
    {
        [Key]
        public int EndShiftLogID { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        public int? ManagerID { get; set; }
        public int? UserId { get; set; }
        public bool? IsDriver { get; set; }
        public string TextReport { get; set; }
        public bool? Archived { get; set; }
        public int? TerminalId { get; set; }
        public int? CashDrawerId { get; set; }
        public double? DepositsOffset { get; set; }
        public bool? DrawerReset { get; set; }
        public int? DrawerResetId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
