/*
 * Defines a trip record with a Guid Id, directions text, map bytes, a code, store and driver
 * names, an optional timestamp and a Finished flag; its orders and display texts are NotMapped, so
 * they live only in memory.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;

namespace MobileEntities.Models
{
    public class Trip 
    {

        public Trip()
        {
            this.Orders = new List<OrderSummary>();
        }

        public Guid Id { get; set; }
        public string Directions { get; set; }
        public byte[] Map { get; set; }
        public int Code { get; set; }
        public string StoreId { get; set; }
        public DateTime? TimeStamp { get; set; }
        public bool Finished { get; set; }
        public string DriverName { get; set; }

        [NotMapped]
        public List<OrderSummary> Orders { get; set; }

        [NotMapped]
        public int DisplayIndex { get; set; } = 0;


        [NotMapped]
        public string TimeStampText { get; set; } = string.Empty;

        [NotMapped]
        public string OrderCountText { get; set; } = string.Empty;
        
        [NotMapped]
        public string ElapsedTimeText { get; set; } = string.Empty;

        /// <summary>
        /// Starts null, unlike the new instance each OrderSummary gets, so check it before use.
        /// </summary>
        [NotMapped]
        public CreditCardProcessingInfo CreditCardProcessingInfo { get; set; } = null;

    }
}
