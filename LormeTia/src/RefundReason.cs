/*
 * Maps one row of the RefundReasons table, holding the reason text, a disabled flag, and the
 * RowGuid and IsSynced values that the constructor initialises.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the RefundReasons table.
    /// </summary>
    [Table("RefundReasons")]
    public class RefundReason : INotifyPropertyChanged
    {
        public RefundReason()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int RefundReasonId { get; set; }
        public bool? Disabled { get; set; }
        public bool? IsSynced { get; set; }
        /// <summary>
        /// C# does not allow a member to share its enclosing type's name. The property is therefore
        /// RefundReason1, and this attribute maps it to the RefundReason column.
        /// </summary>
        [Column("RefundReason")]
        public string RefundReason1 { get; set; }
        public Guid RowGuid { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
