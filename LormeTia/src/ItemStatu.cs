/*
 * Entity pairing an item status id with a description of at most 50 characters, plus a row GUID, a
 * sync flag and an unmapped StoreId.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class ItemStatu
    {

        #region :======> Constructor <======

        public ItemStatu()
        {
            RowGuid = Guid.NewGuid();
            // New records start as not yet synced instead of null.
            IsSynced = false;
        }

        #endregion
        
        [Key]
        public int ItemStatusId { get; set; } // ItemStatusId (Primary key)

        [StringLength(50)]
        public string ItemStatusDescription { get; set; }

        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        // Extended Properties

        [NotMapped]
        public string StoreId { get; set; }

    }
}
