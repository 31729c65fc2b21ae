/*
 * Entity defining one table status, with its TableStatusId, description, display Position, a Color
 * string, a Disable flag, and store, merchant and sync fields.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Xamarin.Forms;

namespace LormeTia

{
    public partial class TableStatusDefinition
    {
        [Key]
        public int Id { get; set; }
        public int TableStatusId { get; set; }
        /// <summary>
        /// Description, Color and MerchantId start as empty strings, not null.
        /// </summary>
        public string Description { get; set; } = "";
        public int Position { get; set; }
        public string Color { get; set; } = "";
        public bool Disable { get; set; }
        public Color XamarinColor { get; set; }
        public string StoreId { get; set; }
        public string MerchantId { get; set; } = "";
        public bool IsSynced { get; set; }
        /// <summary>
        /// No constructor assigns RowGuid here, so it keeps its default until something sets it.
        /// </summary>
        public Guid RowGuid { get; set; }
    }
}
