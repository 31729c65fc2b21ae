/*
 * Holds one prep ticket record as plain auto-properties: a timestamp, the ticket and prep printer
 * it links, the text to print, a printed flag, and store, merchant, sync and row-guid fields.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class PrepTicket : INotifyPropertyChanged
    {
        /// <summary>
        /// [Key] marks Id as the primary key for data-annotation mapping.
        /// </summary>
        [Key]
        public int Id { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public int TicketId { get; set; }
        public int PrepPrinterId { get; set; }
        public string PrepText { get; set; }
        public bool IsPrinted { get; set; }

        public string StoreId { get; set; }
        public bool IsSynced { get; set; }

        public string MerchantId { get; set; }

        public Guid RowGuid { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;

    }

}
