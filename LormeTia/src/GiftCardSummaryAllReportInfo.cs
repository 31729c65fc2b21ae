/*
 * Holds one gift card row for an all-cards summary. It has the same seven properties as
 * GiftCardSummaryActiveReportInfo but no shared base type.
 */
using System;

namespace LormeTia
{
    public class GiftCardSummaryAllReportInfo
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
