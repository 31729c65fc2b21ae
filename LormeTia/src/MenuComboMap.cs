/*
 * Maps the MenuComboMap table through its key alone, so queries through this class read and write
 * only MenuComboMapId.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the MenuComboMap table.
    /// </summary>
    [Table("MenuComboMap")]
    public class MenuComboMap : INotifyPropertyChanged
    {
        [Key]
        public int MenuComboMapId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
