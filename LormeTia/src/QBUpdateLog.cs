/*
 * Maps one row of the QBUpdateLog table, recording an update type, a business-day start and end, a
 * receipt id, a status code with its description, a timestamp and a transaction id. Every column
 * except the key is nullable.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the QBUpdateLog table.
    /// </summary>
    [Table("QBUpdateLog")]
    public class QBUpdateLog : INotifyPropertyChanged
    {
        [Key]
        public int QBUpdateLogId { get; set; }
        public int? UpdateType { get; set; }
        public DateTime? BusinessDayStart { get; set; }
        public DateTime? BusinessDayEnd { get; set; }
        public int? QBReceiptId { get; set; }
        public int? StatusCode { get; set; }
        /// <summary>
        /// Limited to 200 characters by the StringLength attribute, which Entity Framework uses for
        /// validation and column size.
        /// </summary>
        [StringLength(200)]
        public string StatusDescription { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        /// <summary>
        /// Limited to 50 characters by the StringLength attribute.
        /// </summary>
        [StringLength(50)]
        public string TxnId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
