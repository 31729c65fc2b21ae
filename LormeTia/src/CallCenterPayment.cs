/*
 * Holds a call-center payment as a plain entity with no change notification. The constructor gives
 * each instance a fresh RowGuid and marks it unsynced.
 */
namespace LormeTia
{
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;

    public partial class CallCenterPayment
    {
        public CallCenterPayment()
        {
            this.RowGuid = Guid.NewGuid();
            this.IsSynced = false;
        }

        /// <summary>
        /// With Identity set, the database generates this Guid key on insert, while RowGuid is
        /// filled on the client.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public Guid Id { get; set; }

        public int TicketId { get; set; }

        public string StoreId { get; set; }
        
        public string Description { get; set; }

        public string Notes { get; set; }

        public double Amount { get; set; }

        public double AmountTendered { get; set; }

        public double AmountWillTender { get; set; }

        public Guid RowGuid { get; set; }

        public bool? IsSynced { get; set; }

    }
}
