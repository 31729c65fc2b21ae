/*
 * Holds one inventory aisle record. Data annotations mark the key, cap the name at 50 characters
 * and supply the labels and help text shown for each field. The store and merchant ids are kept
 * only in memory. A new instance gets a fresh RowGuid and starts unsynced.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class InventoryAisle : INotifyPropertyChanged
    {
        public InventoryAisle()
        {
            // Each new object gets its own Guid, so it has an identity before AisleId is set,
            // since AisleId stays 0 until then.
            RowGuid = Guid.NewGuid();
            // IsSynced is nullable, so null is a state distinct from the false set here.
            IsSynced = false;
        }

        /// <summary>
        /// A name longer than 50 characters fails StringLength validation.
        /// </summary>
        [StringLength(50)]
        [Display(Name = "Description", Description = "Enter a brief description for the inventory aisle")]
        public string AisleName { get; set; }

        [Display(Name = "Hide", Description = "Suppress this inventory aisle on reports")]
        public bool? Disable { get; set; }

        [Display(Name = "Back Room", Description = "Set this inventory aisle as a back room on reports")]
        public bool? BackRoom { get; set; }

        [Display(Name = "Sort Order", Description = "Select the sort order For this inventory aisle")]
        public int? SortOrder { get; set; }

        /// <summary>
        /// ReadOnly(true) and the Reporting category affect how a property grid shows the key, not
        /// whether code can assign it.
        /// </summary>
        [Key]
        [ReadOnly(true)]
        [Category("Reporting")]
        [Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        public int AisleId { get; set; }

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
