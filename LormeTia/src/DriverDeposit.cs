/*
 * Maps a driver deposit row that carries only its integer primary key, with PropertyChanged
 * declared to satisfy INotifyPropertyChanged.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the DriverDeposits table.
    /// </summary>
    [Table("DriverDeposits")]
    public class DriverDeposit : INotifyPropertyChanged
    {
        [Key]
        public int DriverDepositId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
