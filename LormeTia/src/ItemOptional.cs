/*
 * Entity for an optional item button with its position, caption, prep text, image id and disable
 * flag; StoreId and MerchantId are unmapped.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class ItemOptional
    {
        public ItemOptional()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        /// <summary>
        /// Without a Key attribute, this relies on the class-name-plus-Id naming convention to be
        /// chosen as the primary key.
        /// </summary>
        public int ItemOptionalId { get; set; }

        public int? ButtonPosition { get; set; }

        [StringLength(50)]
        public string ButtonText { get; set; }

        [StringLength(50)]
        public string PrepText { get; set; }

        public int? ButtonImageId { get; set; }

        public bool? Disable { get; set; }

        public Guid RowGuid { get; set; }

        public bool? IsSynced { get; set; }

        // Extended Properties

        [NotMapped]
        public string StoreId { get; set; }

        [NotMapped]
        public string MerchantId { get; set; }

    }
}
