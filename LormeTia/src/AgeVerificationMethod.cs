/*
 * Holds one age verification method record: a key, a name of up to 25 characters, an optional
 * button position and keyboard prompt settings.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the AgeVerificationMethods table.
    /// </summary>
    [Table("AgeVerificationMethods")]
    public class AgeVerificationMethod : INotifyPropertyChanged
    {
        [Key]
        public int AgeVerificationMethodId { get; set; }
        /// <summary>
        /// A member cannot share its class's name, so Column maps this property to the
        /// AgeVerificationMethod column.
        /// </summary>
        [Column("AgeVerificationMethod")]
        [StringLength(25)]
        public string AgeVerificationMethod1 { get; set; }
        public int? ButtonPosition { get; set; }
        public bool? ShowKeyboard { get; set; }
        [StringLength(35)]
        public string KeyboardPrompt { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
