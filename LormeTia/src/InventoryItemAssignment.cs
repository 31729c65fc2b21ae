/*
 * Maps one row of the InventoryItemAssignments table, keyed by MenuRecipeId. Each row links an
 * inventory id to an item id and an item type, with a nullable Quantity, and null in any of these
 * columns passes through as null.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the InventoryItemAssignments table.
    /// </summary>
    [Table("InventoryItemAssignments")]
    public class InventoryItemAssignment : INotifyPropertyChanged
    {
        [Key]
        public int MenuRecipeId { get; set; }
        public int? InventoryId { get; set; }
        public int? ItemId { get; set; }
        public int? ItemTypeId { get; set; }
        public double? Quantity { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
