/*
 * Maps one combo row to the Combos table: description, price, upsize, expiry, on and off times,
 * and up to five category ids.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Combos table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("Combos")]
    public class Combo : INotifyPropertyChanged
    {
        [Key]
        public int ComboId { get; set; }
        /// <summary>
        /// This is the only length-limited column here: StringLength(50) caps Description for
        /// validation and for the mapped column size.
        /// </summary>
        [StringLength(50)]
        public string Description { get; set; }
        public bool? Disable { get; set; }
        public double? Price { get; set; }
        public double? Upsize { get; set; }
        public DateTime? Expires { get; set; }
        public DateTime? TimeOn { get; set; }
        public DateTime? TimeOff { get; set; }
        public int? Category1 { get; set; }
        public int? Category2 { get; set; }
        public int? Category3 { get; set; }
        public int? Category4 { get; set; }
        public int? Category5 { get; set; }
        /// <summary>
        /// These TimeSpan values are not nullable and default to zero; they are NotMapped, unlike
        /// the stored TimeOn and TimeOff.
        /// </summary>
        [NotMapped]
        public TimeSpan TimeSpanOff { get; set; }
        [NotMapped]
        public TimeSpan TimeSpanOn { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
