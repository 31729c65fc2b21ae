/*
 * Maps one delivery row to the Deliveries table, keyed by DeliveryId, with an optional ticket id,
 * user id, and in and out times.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Deliveries table.
    /// </summary>
    [Table("Deliveries")]
    public class Delivery : INotifyPropertyChanged
    {
        [Key]
        public int DeliveryId { get; set; }
        public int? TicketId { get; set; }
        /// <summary>
        /// Either time may be null independently of the other.
        /// </summary>
        public DateTime? TimeIn { get; set; }
        public DateTime? TimeOut { get; set; }
        public int? UserId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
