using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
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
