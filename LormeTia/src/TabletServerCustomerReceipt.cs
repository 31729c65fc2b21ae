/*
 * Entity recording a receipt print from a tablet, with an optional ticket, printer and timestamp.
 * The constructor assigns a fresh RowGuid and sets IsSynced false.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public partial class TabletServerCustomerReceipt : INotifyPropertyChanged
    {
        public TabletServerCustomerReceipt()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        /// <summary>
        /// Without a [Key] attribute, this ClassName+Id name makes the property the key under EF's
        /// naming convention.
        /// </summary>
        public int TabletServerCustomerReceiptId { get; set; }
        public int? TicketId { get; set; }
        /// <summary>
        /// PrinterId is stored as a nullable double, not an integer.
        /// </summary>
        public double? PrinterId { get; set; }
        public DateTime? TimeDateStamp { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string StoreId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
