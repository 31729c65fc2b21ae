/*
 * Maps the PMSTransactions table through its key alone, so queries through this class read and
 * write only PMSTransactionId.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the PMSTransactions table.
    /// </summary>
    [Table("PMSTransactions")]
    public class PMSTransaction : INotifyPropertyChanged
    {
        [Key]
        public int PMSTransactionId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
