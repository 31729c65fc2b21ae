/*
 * Defines a keyed delivery zone record with its name, description, charge, optional tax rate,
 * disable flag and free limit. The AddINotifyPropertyChangedInterface attribute from the
 * PropertyChanged library requests automatic change notification for its auto-properties. The
 * NotMapped display name and store and merchant ids are not stored.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations.Schema;
using PropertyChanged;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class DeliveryZone : INotifyPropertyChanged
    {
        [Key]
        public int DeliveryZoneId { get; set; }
        public int? ButtonPosition { get; set; } = 0;
        [StringLength(50)]
        public string ZoneName { get; set; } = "";
        [StringLength(50)]
        public string ZoneDescription { get; set; } = "";
        public double? ZoneCharge { get; set; } = 0;
        public Int16? TaxRateId { get; set; }
        public bool? Disable { get; set; }
        public double? FreeLimit { get; set; }=0;
        [NotMapped]
        public string ZoneNameDisplay { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }
        /// <summary>
        /// Each new zone gets a fresh RowGuid and starts unsynced. The initializers already set
        /// ButtonPosition, ZoneCharge and FreeLimit to 0 and the name strings to empty, while
        /// TaxRateId and Disable stay null.
        /// </summary>
        public DeliveryZone()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
