/*
 * Maps the Messages table through its key alone, so queries through this class read and write only
 * MessageId.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Messages table.
    /// </summary>
    [Table("Messages")]
    public class Message : INotifyPropertyChanged
    {
        [Key]
        public int MessageId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
