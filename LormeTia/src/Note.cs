/*
 * Holds one timestamped note as a database-mapped record, with a nullable hide flag and a nullable
 * sync flag. Like other synced records, the constructor gives each new instance a fresh Guid and
 * marks it unsynced.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using PropertyChanged;

namespace LormeTia
{
    public class Note : INotifyPropertyChanged
    {
        [Key]
        public int NoteId { get; set; }

        /// <summary>
        /// Stored in the Note column, limited to 100 characters.
        /// </summary>
        [Column("Note")]
        [StringLength(100)]
        public string NoteText { get; set; }

        public DateTime TimeDateStamp { get; set; }
        
        public bool? Hide { get; set; }

        public Guid RowGuid { get; set; }

        public bool? IsSynced { get; set; }

        /// <summary>
        /// Not mapped, so this value is never persisted.
        /// </summary>
        [NotMapped]
        public string StoreId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

        public Note()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }
    }
}
