/*
 * Bundles the inputs for starting an order: the customer, delivery zone, guest count, order and
 * order type, seating chart, store, loyalty card, reorder and tax-exemption flags.
 */
using System; 
using PropertyChanged;
using SettingsHelpers;
using System.ComponentModel.DataAnnotations; 
using System.ComponentModel.DataAnnotations.Schema;
namespace LormeTia
{
    public class StartOrderArgs
    {
        public Int32 CustomerDetailsId { get; set; } // CustomerDetailsId 
        public Int32 DeliveryZoneId { get; set; } // DeliveryZoneId 
        public Int32 GuestCount { get; set; } // GuestCount 
        public Boolean IsReorder { get; set; } // IsReorder 
        public Int32 LoyaltyCardId { get; set;}
        public String LoyaltyCardTrack { get; set;}
        public Int32 OrderId { get; set; } // OrderId 
        public Int32 OrderTypeId { get; set; } // OrderTypeId 
        public Int32 SeatingChartID { get; set; } // SeatingChartID 
        /// <summary>
        /// StoreId is a String, while every other ID in this class is an Int32.
        /// </summary>
        public String StoreId { get; set; } // StoreId 
        public Boolean TaxExemptCustomer { get; set; } // TaxExemptCustomer 
        
        /// <summary>
        /// Holds a full Customer object beside CustomerDetailsId, and nothing in this class keeps
        /// the two consistent.
        /// </summary>
        public Customer Customer { get; set; }
     
    }
}
