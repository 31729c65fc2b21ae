/*
 * Entity for a named special event whose description is required and limited to 255 characters.
 * Each new instance gets its own RowGuid and starts with IsSynced false.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using PropertyChanged;

namespace LormeTia
{
    public partial class SpecialEvent : INotifyPropertyChanged
    {
        public SpecialEvent()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        /// <summary>
        /// There is no [Key] attribute here, so EF treats SpecialEventId as the key by its
        /// ClassName+Id naming convention.
        /// </summary>
        public int SpecialEventId { get; set; }
        [Required]
        [StringLength(255)]
        public string? SpecialEventDescription { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        
        /// <summary>
        /// StoreId and MerchantId live only in memory and are not stored in the table.
        /// </summary>
        [NotMapped]
        public string StoreId { get; set; }
        
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
