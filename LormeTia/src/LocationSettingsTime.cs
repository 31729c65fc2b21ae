/*
 * Maps one row of the LocationSettingsTime table: a SettingKey of up to 200 characters with a
 * nullable TimeSpan value. Unlike the other LocationSettings classes, it has no constructor and no
 * RowGuid, IsSynced, StoreId or MerchantId.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the LocationSettingsTime table.
    /// </summary>
    [Table("LocationSettingsTime")]
    public class LocationSettingsTime : INotifyPropertyChanged
    {
        [Key]
        public int SettingID { get; set; }
        [StringLength(200)]
        public string SettingKey { get; set; }
        public TimeSpan? SettingValue { get; set; }
        [StringLength(200)]
        public string Description { get; set; }
        public int? LocationSettingsTypeId { get; set; }
        public int? HelpID { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
