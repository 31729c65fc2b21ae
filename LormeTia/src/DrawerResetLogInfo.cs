/*
 * Plain data for one drawer reset log entry, pairing raw values (ids, cash in drawer, over/short
 * amount, ticket count, timestamp) with display text and colour strings for the same entry. It has
 * no change notification, so a view bound to it will not see later edits.
 */
using System;

namespace LormeTia
{
    public class DrawerResetLogInfo
    {
        public int CashDrawerId { get; set; }
        public double CashInDrawer { get; set; }
        public string CashInDrawerText { get; set; }
        public string DateTimeText { get; set; }
        public int DrawerResetId { get; set; }
        public string LogIDText { get; set; }
        public string OrderCountText { get; set; }
        public double OverShortAmount { get; set; }
        public string OverShortBackgroundColor { get; set; }
        public string OverShortForegroundColor { get; set; }
        public string OverShortText { get; set; }
        public string StationDrawerText { get; set; }
        public int TerminalId { get; set; }
        public string TextReport { get; set; }
        public int TicketCount { get; set; }
        public DateTime TimeDateStamp { get; set; }
        public int UserId { get; set; }
        public string UserNameText { get; set; }
    }
}
