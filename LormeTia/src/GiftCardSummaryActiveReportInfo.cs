/*
 * Holds one gift card row for an active-cards summary. Its seven properties match
 * GiftCardSummaryAllReportInfo exactly, and nothing here filters on Disabled or Expires.
 */
using System;

namespace LormeTia
{
    public class GiftCardSummaryActiveReportInfo
    {
        public int GiftCardID { get; set; }
        public string GiftCardStripe { get; set; }
        public string SoldBy { get; set; }
        public double CurrentValue { get; set; }
        public bool Disabled { get; set; }
        public DateTime Expires { get; set; }
        public DateTime SoldOn { get; set; }
    }
}
