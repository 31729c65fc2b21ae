/*
 * Maps one row of the ForeignLanguages table: a key, the EnglishText, twenty-six translation
 * columns Language1 to Language26, and a nullable ScreenID. Properties bind to columns by name, so
 * the declaration order here does not decide which column a property maps to.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the ForeignLanguages table.
    /// </summary>
    [Table("ForeignLanguages")]
    public class ForeignLanguage : INotifyPropertyChanged
    {
        [Key]
        public int ForeignLanguageId { get; set; }
        public string EnglishText { get; set; }
        /// <summary>
        /// The properties run in text order (Language1, Language10 to Language19, Language2, and so
        /// on), not numeric order. There are 26 of them with no gaps.
        /// </summary>
        public string Language1 { get; set; }
        public string Language10 { get; set; }
        public string Language11 { get; set; }
        public string Language12 { get; set; }
        public string Language13 { get; set; }
        public string Language14 { get; set; }
        public string Language15 { get; set; }
        public string Language16 { get; set; }
        public string Language17 { get; set; }
        public string Language18 { get; set; }
        public string Language19 { get; set; }
        public string Language2 { get; set; }
        public string Language20 { get; set; }
        public string Language21 { get; set; }
        public string Language22 { get; set; }
        public string Language23 { get; set; }
        public string Language24 { get; set; }
        public string Language25 { get; set; }
        public string Language26 { get; set; }
        public string Language3 { get; set; }
        public string Language4 { get; set; }
        public string Language5 { get; set; }
        public string Language6 { get; set; }
        public string Language7 { get; set; }
        public string Language8 { get; set; }
        public string Language9 { get; set; }
        /// <summary>
        /// Nullable, so a row may carry no ScreenID at all.
        /// </summary>
        public int? ScreenID { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
