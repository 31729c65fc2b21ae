/*
 * Maps one row of the SeatingCharts table, holding a caption, a disabled flag, an image id, a
 * default flag and a background color string.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the SeatingCharts table.
    /// </summary>
    [Table("SeatingCharts")]
    public class SeatingChart : INotifyPropertyChanged
    {
        /// <summary>
        /// The key is SeatingChartsId. SeatingChartDetail's own key is SeatingChartId, which
        /// differs by one letter.
        /// </summary>
        [Key]
        public int SeatingChartsId { get; set; }
        public string ButtonCaption { get; set; }
        public bool? Disable { get; set; }
        public int? ImageId { get; set; }
        public bool? IsDefault { get; set; }
        public string BackgroundColorTop { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
