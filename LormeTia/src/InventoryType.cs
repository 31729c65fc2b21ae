/*
 * Entity for an inventory type with a row GUID, a sync flag that starts false, and a StoreId kept
 * only in memory.
 */
#region Using Directives

using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

#endregion

namespace LormeTia
{
    // InventoryType
    public class InventoryType
    {

        #region :========> Constructor <========

        public InventoryType()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        #endregion
        
        public int InventoryTypeId { get; set; } // PK - InventoryTypeId (Primary key)
        /// <summary>
        /// A member cannot share its enclosing class's name, so Column maps this renamed property
        /// back to the InventoryType column.
        /// </summary>
        [StringLength(50)]
        [Column("InventoryType")]
        public string InventoryType1 { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        // Extended Properties

        [NotMapped]
        public string StoreId { get; set; }

    }
}
