using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Languages table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("Languages")]
    public class Language : INotifyPropertyChanged
    {
        [Key]
        public int ID { get; set; }
        public int? LanguageId { get; set; }
        public string MSLanguageCode { get; set; }
        public int? CharacterSetId { get; set; }
        [NotMapped]
        public bool IsDefault { get; set; }
        public bool? IsRightToLeft { get; set; }
        public string LanguageName { get; set; }
        public int? PrintCodePage { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
