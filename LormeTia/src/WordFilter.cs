/*
 * Holds a search text and a replacement text, each limited to 200 characters by StringLength,
 * keyed by Id; nothing in the class applies the replacement.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the WordFilters table.
    /// </summary>
    [Table("WordFilters")]
    public class WordFilter : INotifyPropertyChanged
    {
        [Key]
        public int Id { get; set; }
        [StringLength(200)]
        public string SearchText { get; set; }
        [StringLength(200)]
        public string ReplaceText { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
