/*
 * Maps a tax rate onto the Taxes table through data annotation attributes, with TaxRateId as the
 * key. A rate carries up to three numbered tax parts, each a group of abbreviation, alias, minimum
 * and value columns. The value columns are nullable, so a part that is not set reads as null
 * rather than as zero.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Taxes table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("Taxes")]
    public class Tax : INotifyPropertyChanged
    {
        [Key]
        public int TaxRateId { get; set; }
        [NotMapped]
        public string Description { get; set; }
        public bool? Enabled { get; set; }
        public string ShortName { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        public string Tax1Abb { get; set; }
        public string Tax1Alias { get; set; }
        public double? Tax1Minimum { get; set; }
        public double? Tax1Value { get; set; }
        public string Tax2Abb { get; set; }
        public string Tax2Alias { get; set; }
        public double? Tax2Minimum { get; set; }
        public double? Tax2Value { get; set; }
        public string Tax3Abb { get; set; }
        public string Tax3Alias { get; set; }
        public double? Tax3Minimum { get; set; }
        public double? Tax3Value { get; set; }
        public string TaxName { get; set; }
        /// <summary>
        /// Not a column and not nullable, so it starts at 0 until the reading code sets it.
        /// </summary>
        [NotMapped]
        public double TotalTax { get; set; }
        [NotMapped]
        public bool IsSelected { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
