/*
 * Links a printer id and name to a store with an enabled flag, plus a sync flag and row guid. No
 * constructor sets RowGuid, so it stays Guid.Empty until assigned.
 */
using PropertyChanged;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel;

namespace LormeTia
{
    public class DataServiceReceiptPrinter : INotifyPropertyChanged
    {
        [Key]
        public int Id { get; set; }
        public int PrinterId { get; set; }
        public string PrinterName { get; set; }
        public bool IsEnabled { get; set; }
        public string StoreId { get; set; }
        public bool IsSynced { get; set; }
        public Guid RowGuid { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
