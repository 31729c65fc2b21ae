/*
 * Holds an image category: a keyed id, a name of up to 50 characters, and a new row GUID with the
 * sync flag set to false.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class ImageCategory
    {
        public ImageCategory()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int ImageCategoryId { get; set; }

        /// <summary>
        /// Mapped to the ImageCategory column, because a member cannot share its class's name.
        /// </summary>
        [Column("ImageCategory")]
        [StringLength(50)]
        public string ImageCategory1 { get; set; }

        public Guid RowGuid { get; set; }

        public Nullable<bool> IsSynced { get; set; }

        [NotMapped]
        public string StoreId { get; set; }
    }
}
