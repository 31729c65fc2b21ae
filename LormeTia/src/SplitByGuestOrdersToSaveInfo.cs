/*
 * Groups a ticket, its list of guest checks, and the original order, guest and maximum
 * order-detail IDs, for a split-by-guest save.
 */
using System;
using System.Collections.Generic;

namespace LormeTia
{
    public  class SplitByGuestOrdersToSaveInfo
    {
        public Ticket OrderInfo { get; set; }
        public List<GuestCheck> GuestCheckList { get; set; }
        public Int32 OriginalOrderId { get; set; }
        public Int32 GuestId { get; set; }
        public Int32 MaximumOrderDetailsId { get; set; }
    }
}
