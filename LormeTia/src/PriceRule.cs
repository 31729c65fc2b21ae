/*
 * Describes one pricing rule as a plain record of auto-properties. It holds the item or item type
 * the rule targets, a price with a price method, and a priority. Its conditions cover loyalty
 * card, order type, customer type, minimum order total, station, date and time ranges, and seven
 * day flags. The class stores these values without evaluating them.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class PriceRule : INotifyPropertyChanged
    {
        [Key]
        public int Id { get; set; }
        /// <summary>
        /// Starts as an empty string so a new rule never holds null here, unlike StoreId, which
        /// stays null until it is set.
        /// </summary>
        public string Description { get; set; } = string.Empty;
        public int ItemId { get; set; }
        public int ItemTypeId { get; set; }
        public double Price { get; set; }
        public int PriceMethod { get; set; }
        public int Priority { get; set; }
        public bool IsEnabled { get; set; }
        public bool LoyaltyCardRequired { get; set; }
        public int OrderTypeId { get; set; }
        public int CustomerTypeId { get; set; }
        public double MinimumOrderTotal { get; set; }
        /// <summary>
        /// These flags are kept apart from the date and time values below, and nothing checks that
        /// StartDate precedes EndDate.
        /// </summary>
        public bool DateRestrictions { get; set; }
        public bool TimeRestrictions { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        public bool Day0 { get; set; }
        public bool Day1 { get; set; }
        public bool Day2 { get; set; }
        public bool Day3 { get; set; }
        public bool Day4 { get; set; }
        public bool Day5 { get; set; }
        public bool Day6 { get; set; }
        public Guid RowGuid { get; set; }
        /// <summary>
        /// Nullable here, unlike the other records, so it has three states and defaults to null
        /// rather than false.
        /// </summary>
        public bool? IsSynced { get; set; }
        public string StoreId { get; set; }
        public bool ExcludeUpcharges { get; set; }
        public int PosStationId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

    }

}
