using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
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
