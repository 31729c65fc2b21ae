using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [Table("ItemTypes")]
    public class ItemType : INotifyPropertyChanged
    {
        [Key]
        public int ItemTypeId { get; set; }
        [NotMapped]
        public string ItemTypeDescription { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
