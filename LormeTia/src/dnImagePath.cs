/*
 * Maps dnImagePath to the DnImagePaths table, keyed by dnImagePathId, with a single ImagePathData
 * string column that has no length limit.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the DnImagePaths table.
    /// </summary>
    [Table("DnImagePaths")]
    public class dnImagePath : INotifyPropertyChanged
    {
        [Key]
        public int dnImagePathId { get; set; }
        public string ImagePathData { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
