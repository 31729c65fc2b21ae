/*
 * Holds a description of at most 50 characters, three nullable flags (SendEmail, SendSMS, CheckIn)
 * and a nullable button position, keyed by WebOrderStatusId; no setter enforces the length.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the WebOrderStatus table.
    /// </summary>
    [Table("WebOrderStatus")]
    public class WebOrderStatus : INotifyPropertyChanged
    {
        [Key]
        public int WebOrderStatusId { get; set; }
        [StringLength(50)]
        public string WebOrderStatusDesc { get; set; }
        public bool? SendEmail { get; set; }
        public bool? SendSMS { get; set; }
        public bool? CheckIn { get; set; }
        public int? ButtonPosition { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
