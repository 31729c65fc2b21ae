/*
 * Defines a stored inventory adjustment reason with a sync flag and a per-instance RowGuid, plus
 * unmapped store and merchant ids.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace LormeTia
{
    public class InventoryAdjustReason
    {
        public InventoryAdjustReason()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }
       
        public int InventoryAdjustReasonId { get; set; }
        /// <summary>
        /// C# forbids a member named like its enclosing class, so the property carries a suffix and
        /// Column keeps the plain column name.
        /// </summary>
        [Column("InventoryAdjustReason")]
        [StringLength(50)]
        public string InventoryAdjustReason1 { get; set; }
       
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string StoreId { get; set; }

        [NotMapped]
        public string MerchantId { get; set; }
        
    }
}
