/*
 * Holds one order item that carries a pre-tax discount: quantity, item id and name, ticket and
 * time, price, and the discount's amount, integer type, name and id, with user details.
 */
using System;

namespace LormeTia

{
    public class OrderItemDiscountsReportInfo
    {
        public double Quantity { get; set; }
        public int ItemId { get; set; }
        public string ItemName { get; set; }
        public int TicketId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public double Price { get; set; }
        public double PreTaxDiscountAmount { get; set; }
        public int PreTaxDiscountType { get; set; }
        public string PreTaxDiscountName { get; set; }
        public string UserName { get; set; }
        public int PreTaxDiscountId { get; set; }
        public string LastName { get; set; }
        public string FirstName { get; set; }
        /// <summary>
        /// PreTaxDiscountUserId sits beside UserName, LastName and FirstName, but nothing here ties
        /// those names to that id.
        /// </summary>
        public int PreTaxDiscountUserId { get; set; }
    }
}
