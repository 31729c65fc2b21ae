/*
 * Maps the MenuComboDefinitions table through its key alone, so queries through this class read
 * and write only MenuComboDefinitionId.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the MenuComboDefinitions table.
    /// </summary>
    [Table("MenuComboDefinitions")]
    public class MenuComboDefinition : INotifyPropertyChanged
    {
        [Key]
        public int MenuComboDefinitionId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
