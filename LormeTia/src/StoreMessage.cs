/*
 * Maps one row of the StoreMessages table, holding a user name, store and merchant ids, the
 * message text, direction and read flags, and a timestamp. The constructor sets a new RowGuid and
 * IsSynced to false.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the StoreMessages table.
    /// </summary>
    [Table("StoreMessages")]
    public class StoreMessage : INotifyPropertyChanged
    {
        /// <summary>
        /// This also runs for loaded rows; Entity Framework then replaces both values with the
        /// stored ones.
        /// </summary>
        public StoreMessage()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int Id { get; set; }
        [StringLength(50)]
        public string UserName { get; set; }
        /// <summary>
        /// StoreId and MerchantId are persisted columns here, unlike the NotMapped ones in other
        /// classes, and each is limited to 36 characters.
        /// </summary>
        [StringLength(36)]
        public string StoreId { get; set; }
        public string Message { get; set; }
        /// <summary>
        /// ToStore, IsRead, PosReceived and Received are independent nullable flags, each of which
        /// can be null.
        /// </summary>
        public bool? ToStore { get; set; }
        public bool? IsRead { get; set; }
        public bool? PosReceived { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        [StringLength(36)]
        public string MerchantId { get; set; }
        public bool? Received { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
