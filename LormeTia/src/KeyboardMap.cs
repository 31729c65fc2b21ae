/*
 * Maps one row of the KeyboardMap table: a key, the EnglishText, and the DisplayText paired with
 * it.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the KeyboardMap table.
    /// </summary>
    [Table("KeyboardMap")]
    public class KeyboardMap : INotifyPropertyChanged
    {
        [Key]
        public int KeyboardMapId { get; set; }
        /// <summary>
        /// StringLength(1) allows a single character here, while DisplayText may hold up to 5.
        /// </summary>
        [StringLength(1)]
        public string EnglishText { get; set; }
        [StringLength(5)]
        public string DisplayText { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
