using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the RemovedItemReasons table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("RemovedItemReasons")]
    public class RemovedItemReason : INotifyPropertyChanged
    {
        [Key]
        public int RemovedItemReasonId { get; set; }
        public int? ButtonPosition { get; set; }
        public bool? Disabled { get; set; }
        [Column("RemovedItemReason")]
        public string RemovedItemReason1 { get; set; }
        [NotMapped]
        public string StoreId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
