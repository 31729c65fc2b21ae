using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    [Table("CallerIdEntries")]
    public class CallerIdEntry : INotifyPropertyChanged
    {
        [Key]
        public int CallerIdEntryId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
