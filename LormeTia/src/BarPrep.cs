/*
 * Maps one row of bar prep button settings to the BarPrep table: its name, texts, image data,
 * position, and button background and foreground strings.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the BarPrep table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("BarPrep")]
    public class BarPrep : INotifyPropertyChanged
    {
        [Key]
        public int BarPrepId { get; set; }
        public string BarPrepName { get; set; }
        /// <summary>
        /// Image bytes are held as a byte array, which is null when the column is empty.
        /// </summary>
        public byte[] BitmapImage { get; set; }
        public int? ButtonImageId { get; set; }
        public int? ButtonPosition { get; set; }
        /// <summary>
        /// NotMapped and without an initializer, so every instance, whether loaded or new, starts
        /// with IsSelected false.
        /// </summary>
        [NotMapped]
        public bool IsSelected { get; set; }
        public string Language2 { get; set; }
        [NotMapped]
        public string OriginaldnButtonBackground { get; set; }
        [NotMapped]
        public string OriginaldnButtonForeground { get; set; }
        [NotMapped]
        public string PrepText { get; set; }
        public string PrepTextLanguage2 { get; set; }
        /// <summary>
        /// StoreId is NotMapped here, so it is never written to the table.
        /// </summary>
        [NotMapped]
        public string StoreId { get; set; }
        public string VectorImage { get; set; }
        public int? Visibility { get; set; }
        public string dnButtonBackground { get; set; }
        public string dnButtonForeground { get; set; }
        public string dnButtonImagePathFill { get; set; }
        public int? dnImagePathId { get; set; }
        public int? dnImageType { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
