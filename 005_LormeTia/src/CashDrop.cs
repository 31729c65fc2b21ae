using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [Table("CashDrops")]
    public class CashDrop : INotifyPropertyChanged
    {
        [Key]
        public int CashDropId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
