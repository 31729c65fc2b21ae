/*
 * Holds one discount definition for a report, with no behavior: amount, integer Method and
 * Calculation codes, a Disable flag, date and time windows, and per-ticket limits.
 */
using System;

namespace LormeTia
{
    public class DiscountDefinitionsReportInfo
    {
        public int DiscountId { get; set; }
        public string DiscountName { get; set; }
        public int Method { get; set; }
        public double Amount { get; set; }
        public int Calculation { get; set; }
        public bool Disable { get; set; }
        /// <summary>
        /// All four window bounds are non-nullable DateTime values, so an unassigned bound stays
        /// DateTime.MinValue rather than null.
        /// </summary>
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        public double OrderMinimum { get; set; }
        public int OrderTypeId { get; set; }
        public int IdenticalDiscountsPerTicket { get; set; }
        public int ItemsPerTicket { get; set; }
        public bool AllowOtherDiscounts { get; set; }
    }
}
