/*
 * Holds one image record: its raw bytes, name, optional category id, and a row GUID with a sync
 * flag that the constructor sets to a new GUID and false; the attribute weaves change notification
 * into setters.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using PropertyChanged;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class Image : INotifyPropertyChanged
    {
        public Image()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        public int ImageId { get; set; }

        public Nullable<int> ImageCategoryId { get; set; }

        /// <summary>
        /// Stored in the Image column, because a C# member cannot share its class's name.
        /// </summary>
        [Column("Image")]
        public byte[] Image1 { get; set; }

        [StringLength(250)]
        public string ImageName { get; set; }

        public Guid RowGuid { get; set; }

        public Nullable<bool> IsSynced { get; set; }

        [NotMapped]
        public string StoreId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
