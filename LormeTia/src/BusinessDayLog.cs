/*
 * Maps one business-day log row to the BusinessDayLog table: a text report and an optional user id
 * under the key LogId.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the BusinessDayLog table.
    /// </summary>
    [Table("BusinessDayLog")]
    public class BusinessDayLog : INotifyPropertyChanged
    {
        [Key]
        public int LogId { get; set; }
        public string TextReport { get; set; }
        public int? UserId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
