/*
 * Describes a temperature entry: a description of at most 50 characters, a per-row GUID and a
 * nullable sync flag.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class Temperature
    {
        public Temperature()
        {
            // Each new instance gets a fresh GUID and starts unsynced.
            this.RowGuid = Guid.NewGuid();
            this.IsSynced = false;
        }

        public int TemperatureId { get; set; }

        [StringLength(50)]
        public string TemperatureDescription { get; set; }

        public Guid RowGuid { get; set; }

        public bool? IsSynced { get; set; }

        [NotMapped]
        public string StoreId { get; set; }
    }
}
