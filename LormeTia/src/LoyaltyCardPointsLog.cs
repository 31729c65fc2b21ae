/*
 * Maps the LoyaltyCardPointsLog table through its key alone, so queries through this class read
 * and write only LoyaltyCardPointsLogId.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the LoyaltyCardPointsLog table.
    /// </summary>
    [Table("LoyaltyCardPointsLog")]
    public class LoyaltyCardPointsLog : INotifyPropertyChanged
    {
        [Key]
        public int LoyaltyCardPointsLogId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
