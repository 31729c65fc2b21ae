using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the ItemTypes table; the NotMapped members are filled by the code that reads it.
    /// </summary>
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
