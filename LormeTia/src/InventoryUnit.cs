/*
 * Entity for an inventory unit. Its Display, Category and ReadOnly attributes supply captions and
 * help text for editing screens, and StringLength caps each text field. New instances get a fresh
 * RowGuid and start unsynced. NotMapped keeps StoreId and MerchantId out of the table, so they
 * live only in memory.
 */
#region Using Directives

using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

#endregion

namespace LormeTia
{
    // InventoryUnit
    public class InventoryUnit : INotifyPropertyChanged
    {

        #region :======> Constructor <======

        public InventoryUnit()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        #endregion

        /// <summary>
        /// A member cannot share its enclosing class's name, hence the suffix; Column restores the
        /// column name InventoryUnit.
        /// </summary>
        [StringLength(50)]
        [Column("InventoryUnit")]
        [Display(Name = "Unit Name", Description = "Enter the inventory unit name")]
        public string InventoryUnit1 { get; set; }

        [StringLength(50)]
        [Display(Name = "Abbreviation", Description = "Enter the abbreviation For the inventory unit")]
        public string InventoryUnitAbbreviation { get; set; }

        [StringLength(20)]
        [Display(Name = "Pack Description", Description = "Enter the pack description that appears in the Pack column on the inventory count grid")]
        public string PackDescription { get; set; }

        [StringLength(20)]
        [Display(Name = "Case Description", Description = "Enter the case description that appears in the Case column on the inventory count grid")]
        public string CaseDescription { get; set; }

        /// <summary>
        /// Key is set explicitly here, and ReadOnly marks the id as not editable in property
        /// editors.
        /// </summary>
        [Key]
        [ReadOnly(true)]
        [Category("Reporting")]
        [Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        public int InventoryUnitId { get; set; }

        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        // Extended Properties

        [NotMapped]
        public string StoreId { get; set; }

        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

    }
}
