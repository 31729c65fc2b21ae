/*
 * Holds a description of at most 50 characters, a nullable minute offset and a nullable button
 * position, keyed by WebOrderReadyTimeId; the setters themselves enforce no length.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the WebOrderReadyTime table.
    /// </summary>
    [Table("WebOrderReadyTime")]
    public class WebOrderReadyTime : INotifyPropertyChanged
    {
        [Key]
        public int WebOrderReadyTimeId { get; set; }
        [StringLength(50)]
        public string WebOrderReadyTimeDesc { get; set; }
        public int? MinutesOffset { get; set; }
        public int? ButtonPosition { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
