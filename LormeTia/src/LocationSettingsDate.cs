/*
 * Describes one date-valued location setting, keyed by SettingID, with key and description capped
 * at 200 characters and optional links to a settings type and help entry.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [Table("LocationSettingsDate")]
    public class LocationSettingsDate
    {
        /// <summary>
        /// Each new instance gets its own GUID and starts with IsSynced false.
        /// </summary>
        public LocationSettingsDate()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int SettingID { get; set; }

        [StringLength(200)]
        public string SettingKey { get; set; }

        /// <summary>
        /// datetime2 accepts dates before 1753 and finer time precision than plain SQL Server
        /// datetime.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public DateTime? SettingValue { get; set; }

        [StringLength(200)]
        public string Description { get; set; }
        public int? LocationSettingsTypeId { get; set; }
        public int? HelpID { get; set; }

        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        [NotMapped]
        public string StoreId { get; set; }

        [NotMapped]
        public string MerchantId { get; set; }
    }
}
