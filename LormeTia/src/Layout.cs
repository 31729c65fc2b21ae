/*
 * Stores a layout as bytes for an optional user and view, with a row GUID and sync flag set at
 * construction.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public  class Layout
    {
        public int LayoutId { get; set; }
        public int? UserId { get; set; }
        public int? ViewId { get; set; }
        /// <summary>
        /// A member may not share its class's name, so the column is mapped under another name.
        /// </summary>
        [Column("Layout")]
        public byte[] Layout1 { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        [NotMapped]
        public string StoreId { get; set; }

        public Layout()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }
    
    
    }
}
