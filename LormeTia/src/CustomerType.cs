/*
 * Stores a keyed lookup entry pairing an integer id with a description, plus the store id, row
 * guid and nullable sync flag shared by other storable records.
 */
using PropertyChanged;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel;

namespace LormeTia
{
    public class CustomerType : INotifyPropertyChanged
    {
        [Key]
        public int Id { get; set; }
        public string Description { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        public string StoreId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
