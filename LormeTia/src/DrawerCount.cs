/*
 * Maps a drawer count row that carries only its integer primary key, with PropertyChanged declared
 * to satisfy INotifyPropertyChanged.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the DrawerCounts table.
    /// </summary>
    [Table("DrawerCounts")]
    public class DrawerCount : INotifyPropertyChanged
    {
        [Key]
        public int DrawerCountId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
