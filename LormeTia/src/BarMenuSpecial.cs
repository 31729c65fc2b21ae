/*
 * Maps one bar menu special to the BarMenuSpecials table through data annotation attributes, with
 * most columns nullable so a missing value reads as null.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the BarMenuSpecials table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("BarMenuSpecials")]
    public class BarMenuSpecial : INotifyPropertyChanged
    {
        [Key]
        public int SpecialPriceId { get; set; }
        public double? Amount { get; set; }
        public bool? ApplyDiscountOptionals { get; set; }
        public int? BarCategoryId { get; set; }
        public int? BarItemId { get; set; }
        /// <summary>
        /// Inside this class the name DayOfWeek refers to this int? property, so the
        /// System.DayOfWeek enum must be written fully qualified here.
        /// </summary>
        public int? DayOfWeek { get; set; }
        public bool? Disable { get; set; }
        public DateTime? EndTime { get; set; }
        public int? PriceMethod { get; set; }
        public bool? ShowOnList { get; set; }
        public string SpecialName { get; set; }
        public int? SpecialType { get; set; }
        /// <summary>
        /// A plain int, unlike the nullable SpecialType, so a new instance holds 0.
        /// </summary>
        public int SpecialTypeNumeric { get; set; }
        public DateTime? StartTime { get; set; }
        [NotMapped]
        public TimeSpan TimeSpanOff { get; set; }
        [NotMapped]
        public TimeSpan TimeSpanOn { get; set; }
        /// <summary>
        /// There is no initializer, so the list is null until something assigns one.
        /// </summary>
        [NotMapped]
        public List<double> SpecialPrices { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
