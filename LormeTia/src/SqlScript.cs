/*
 * Entity holding a named SQL script text, keyed by SqlScriptID. The constructor gives each
 * instance a new RowGuid and marks it not yet synced.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public partial class SqlScript : INotifyPropertyChanged
    {
        public SqlScript()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int SqlScriptID { get; set; }
        public string? Script { get; set; }
        public string? Name { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        /// <summary>
        /// StoreId is held in memory only and is not persisted with the script.
        /// </summary>
        [NotMapped]
        public string StoreId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
