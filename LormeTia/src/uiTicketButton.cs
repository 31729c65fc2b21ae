/*
 * Holds one button row with a sort position, a caption, a description, a disable flag and an
 * optional image id. The constructor assigns a new RowGuid and sets IsSynced to false, so unsaved
 * rows are distinguishable.
 */
using PropertyChanged;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class uiTicketButton
    {
        public uiTicketButton()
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

        public System.Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        /// <summary>
        /// Not stored; like StoreId on the other button types, it lives only in memory.
        /// </summary>
        [NotMapped]
        public string StoreId { get; set; }

    }
}
