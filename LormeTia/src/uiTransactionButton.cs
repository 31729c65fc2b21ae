/*
 * Carries the same mapped columns as uiTicketButton, plus colors, an icon, a store id and an
 * IsUberEatsButton flag, all marked [NotMapped] so they exist only in memory.
 * AddINotifyPropertyChangedInterface has the PropertyChanged weaver add change notification. The
 * constructor gives each instance a new RowGuid and sets IsSynced to false.
 */
using PropertyChanged;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class uiTransactionButton
    {
        public uiTransactionButton()
        {
            RowGuid = System.Guid.NewGuid();
            IsSynced = false;
        }
        [Key]
        public int ButtonId { get; set; }
        public int? ButtonPosition { get; set; }
        [StringLength(50)]
        public string Description { get; set; }
        [StringLength(50)]
        public string ButtonCaption { get; set; }
        public Nullable<bool> Disable { get; set; }
        public int? ButtonImageId { get; set; }
        /// <summary>
        /// Colors and icon are plain strings here and are not stored, unlike ButtonIcon on
        /// TransactionType, which is mapped.
        /// </summary>
        [NotMapped]
        public string ButtonBackground { get; set; }
        [NotMapped]
        public string ButtonForeground { get; set; }
        [NotMapped]
        public string ButtonIcon { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public bool IsUberEatsButton { get; set; }

        public System.Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
    }
}
