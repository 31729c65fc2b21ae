/*
 * Holds one inventory category record: a name of at most 50 characters, a markup used for
 * suggested prices and a hide flag for reports. The constructor sets id 0, a new RowGuid and
 * IsSynced false. The store and merchant ids are unmapped and live only in memory.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class InventoryCategory : INotifyPropertyChanged
    {
        public InventoryCategory()
        {
            // Zero matches the int default, so a category that has not been given an id reads as
            // 0.
            InventoryCategoryId = 0;
            RowGuid = Guid.NewGuid();
            IsSynced = false;            
        }

        /// <summary>
        /// The column is named InventoryCategory, but C# forbids a member named after its enclosing
        /// class, so the property takes a suffix and Column maps it back.
        /// </summary>
        [StringLength(50)]
        [Column("InventoryCategory")]
        [Display(Name = "Category Name", Description = "Enter the inventory category name")]
        public string InventoryCategory1 { get; set; }

        /// <summary>
        /// Nullable, so a category can have no markup at all rather than a markup of 0.
        /// </summary>
        [Display(Name = "Markup", Description = "Enter the value to use when calculating the menu item suggested price")]
        public double? Markup { get; set; }

        [Display(Name = "Hide", Description = "Suppress this inventory category on reports")]
        public bool? Disable { get; set; }

        [Key]
        [ReadOnly(true)]
        [Category("Reporting")]
        [Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        public int InventoryCategoryId { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        //next two are for internal tracking only no great reason to make them properties of this class or add to
        //the database - other than small performance short cuts
        [NotMapped]
        public string StoreId { get; set; }

        [NotMapped]
        public string MerchantId { get; set; }

        #region INotifyPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion
    }
}
