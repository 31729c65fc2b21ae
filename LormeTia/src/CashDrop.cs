/*
 * Maps the CashDrops table through its key column CashDropId alone; no other column is carried by
 * this class.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the CashDrops table.
    /// </summary>
    [Table("CashDrops")]
    public class CashDrop : INotifyPropertyChanged
    {
        [Key]
        public int CashDropId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
