/*
 * Maps an email message row with nullable send, timestamp and sync columns; each new instance gets
 * a fresh RowGuid and IsSynced false from the constructor.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the EmailMessages table.
    /// </summary>
    [Table("EmailMessages")]
    public class EmailMessage : INotifyPropertyChanged
    {
        public EmailMessage()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int Id { get; set; }
        public DateTime? TimeStamp { get; set; }
        /// <summary>
        /// StringLength limits Subject and Email to 255 characters and StoreId to 36, while Message
        /// has no declared limit.
        /// </summary>
        [StringLength(255)]
        public string Subject { get; set; }
        public string Message { get; set; }
        [StringLength(255)]
        public string Email { get; set; }
        public int? SentBy { get; set; }
        public bool? IsSent { get; set; }
        [StringLength(36)]
        public string StoreId { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        /// <summary>
        /// MerchantId has no column, so it is not stored with the row.
        /// </summary>
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
