/*
 * Records an optional terminal id with a timestamp. Construction sets a fresh RowGuid and sets
 * IsSynced to false.
 */
using PropertyChanged;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{

    public class UpdateStatu
    {
        public UpdateStatu()
        {
            RowGuid = System.Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int UpdateStatusId { get; set; }
        public int? TerminalId { get; set; }

        /// <summary>
        /// Mapped as SQL Server datetime2 rather than datetime, for its wider date range and finer
        /// precision.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public System.DateTime? TimeDateStamp { get; set; }
        public System.Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        [NotMapped]
        public string StoreId { get; set; }
    }
}
