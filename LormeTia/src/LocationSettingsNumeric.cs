/*
 * Maps one row of the LocationSettingsNumeric table: a SettingKey of up to 200 characters with a
 * nullable double value. The constructor seeds RowGuid and IsSynced for new rows, and StoreId and
 * MerchantId are NotMapped.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the LocationSettingsNumeric table.
    /// </summary>
    [Table("LocationSettingsNumeric")]
    public class LocationSettingsNumeric : INotifyPropertyChanged
    {
        public LocationSettingsNumeric()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int SettingID { get; set; }
        [StringLength(200)]
        public string SettingKey { get; set; }
        /// <summary>
        /// A double, so a whole-number setting such as 3 comes back as 3.0 and needs a cast to use
        /// as an int. It may also be null.
        /// </summary>
        public double? SettingValue { get; set; }
        [StringLength(200)]
        public string Description { get; set; }
        public int? LocationSettingsTypeId { get; set; }
        public int? HelpID { get; set; }
        public bool? IsSynced { get; set; }
        public Guid RowGuid { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
