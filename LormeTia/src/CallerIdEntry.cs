/*
 * Maps the CallerIdEntries table through its key column alone; no other column is read or written
 * through this class.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the CallerIdEntries table.
    /// </summary>
    [Table("CallerIdEntries")]
    public class CallerIdEntry : INotifyPropertyChanged
    {
        [Key]
        public int CallerIdEntryId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
