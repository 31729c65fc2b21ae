/*
 * Maps one row of the SeatingChartDetails table, holding a table's position, size, colors, caption
 * and maximum guests. The NotMapped members carry in-memory state such as the guest count, order
 * total, status, elapsed time and user, which are never saved.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the SeatingChartDetails table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("SeatingChartDetails")]
    public class SeatingChartDetail : INotifyPropertyChanged
    {
        /// <summary>
        /// SeatingChartId is this table's own key here, not a reference to SeatingChart, whose key
        /// is named SeatingChartsId.
        /// </summary>
        [Key]
        public int SeatingChartId { get; set; }
        public string FillColor { get; set; }
        /// <summary>
        /// The NotMapped ints and double default to 0, and the NotMapped strings to null, until the
        /// reading code fills them.
        /// </summary>
        [NotMapped]
        public int Guests { get; set; }
        [NotMapped]
        public string GuestsText { get; set; }
        /// <summary>
        /// ImageH, ImageW, PositionX and PositionY are nullable doubles, so any of them can come
        /// back null.
        /// </summary>
        public double? ImageH { get; set; }
        public bool? ImageOnly { get; set; }
        public double? ImageW { get; set; }
        public string LineColor { get; set; }
        public int? MaximumGuests { get; set; }
        [NotMapped]
        public double OrderTotal { get; set; }
        public double? PositionX { get; set; }
        public double? PositionY { get; set; }
        public int? RoomID { get; set; }
        public bool? ShowCaption { get; set; }
        public string StyleKey { get; set; }
        public string TableCaption { get; set; }
        [NotMapped]
        public int TableStatus { get; set; }
        [NotMapped]
        public int TimeElapedMinutes { get; set; }
        [NotMapped]
        public string TimeElapedText { get; set; }
        /// <summary>
        /// UserId is NotMapped here, unlike the UserId columns in other tables, so it never reaches
        /// the database.
        /// </summary>
        [NotMapped]
        public int UserId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
