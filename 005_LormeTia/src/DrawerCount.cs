using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [Table("DrawerCounts")]
    public class DrawerCount : INotifyPropertyChanged
    {
        [Key]
        public int DrawerCountId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
