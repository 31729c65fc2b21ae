/*
 * Maps a void reason onto the VoidReasons table, keyed by VoidReasonId; the constructor gives each
 * instance a fresh RowGuid and sets IsSynced to false.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the VoidReasons table.
    /// </summary>
    [Table("VoidReasons")]
    public class VoidReason : INotifyPropertyChanged
    {
        public VoidReason()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int VoidReasonId { get; set; }
        public int? ButtonPosition { get; set; }
        public bool? Disabled { get; set; }
        public bool? IsSynced { get; set; }
        /// <summary>
        /// C# forbids a member named like its class, so the property is VoidReason1 and Column maps
        /// it to the VoidReason column.
        /// </summary>
        [Column("VoidReason")]
        public string VoidReason1 { get; set; }
        public Guid RowGuid { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
