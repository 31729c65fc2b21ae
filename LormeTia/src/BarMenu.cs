/*
 * Holds one bar menu item: stored columns such as price, category, availability, on and off times,
 * images and button colours, alongside NotMapped members that the database mapping leaves out.
 * Most stored columns are nullable, so a row may leave them unset.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the BarMenu table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("BarMenu")]
    public class BarMenu : INotifyPropertyChanged
    {
        [Key]
        public int BarItemId { get; set; }
        public string ERPID { get; set; }
        public int? Availability { get; set; }
        public string BarMenuItem { get; set; }
        public string Barcode { get; set; }
        public byte[] BitmapImage { get; set; }
        public int? ButtonImageId { get; set; }
        public int? ButtonPosition { get; set; }
        public bool? ExcludeFromDiscounts { get; set; }
        public bool? ExcludeFromSpecialPricing { get; set; }
        /// <summary>
        /// NotMapped, so the value is never read from or written to the table and stays null on a
        /// loaded row until set.
        /// </summary>
        [NotMapped]
        public bool? IsTakeOutNonTaxable { get; set; }
        /// <summary>The tax rate of the item's menu category, set when the bar menu is loaded.</summary>
        [NotMapped]
        public int? TaxRateId { get; set; }
        [NotMapped]
        public string ItemName { get; set; }
        public string ItemSku { get; set; }
        public int? MenuCategoryId { get; set; }
        [NotMapped]
        public string OriginaldnButtonBackground { get; set; }
        [NotMapped]
        public string OriginaldnButtonForeground { get; set; }
        /// <summary>
        /// Nullable, so a row may carry no price.
        /// </summary>
        public double? Price { get; set; }
        [NotMapped]
        public string PriceDisplay { get; set; }
        [NotMapped]
        public string QuantityInStockDisplay { get; set; }
        /// <summary>
        /// Unmapped, so a loaded row has a null list until one is assigned.
        /// </summary>
        [NotMapped]
        public List<InventoryItemAssignment> Recipe { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        /// <summary>
        /// TimeOff and TimeOn are nullable stored times, while the unmapped TimeSpanOn and
        /// TimeSpanOff beside them are not.
        /// </summary>
        public DateTime? TimeOff { get; set; }
        public DateTime? TimeOn { get; set; }
        /// <summary>
        /// Being a non-nullable TimeSpan, it holds TimeSpan.Zero until set.
        /// </summary>
        [NotMapped]
        public TimeSpan TimeSpanOff { get; set; }
        [NotMapped]
        public TimeSpan TimeSpanOn { get; set; }
        public string VectorImage { get; set; }
        public int? Visibility { get; set; }
        public string dnButtonBackground { get; set; }
        public string dnButtonForeground { get; set; }
        public int? dnImagePathId { get; set; }
        public int? dnImageType { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
