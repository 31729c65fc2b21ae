/*
 * Maps the ServerDeposits table with only its int key. No other columns are mapped.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the ServerDeposits table.
    /// </summary>
    [Table("ServerDeposits")]
    public class ServerDeposit : INotifyPropertyChanged
    {
        /// <summary>
        /// The only mapped member, so a row carries nothing but this id.
        /// </summary>
        [Key]
        public int ServerDepositId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
