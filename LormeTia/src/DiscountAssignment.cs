/*
 * Maps a discount assignment row onto a class through data-annotation attributes; every column
 * except the key is nullable, so a value missing in the database reads as null rather than zero or
 * false.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the DiscountAssignments table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("DiscountAssignments")]
    public class DiscountAssignment : INotifyPropertyChanged
    {
        /// <summary>
        /// Key marks DiscountAssignmentId as the row's primary key.
        /// </summary>
        [Key]
        public int DiscountAssignmentId { get; set; }
        public double? Amount { get; set; }
        public double? FixedAmount { get; set; }
        public int? DiscountId { get; set; }
        public bool? IncludeModifiers { get; set; }
        public int? ItemId { get; set; }
        public int? ItemType { get; set; }
        public bool? Mandatory { get; set; }
        public int? MenuType { get; set; }
        public int? Qty { get; set; }
        /// <summary>
        /// Saving this object does not write StoreId, since it has no column.
        /// </summary>
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MenuItemGuid { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
