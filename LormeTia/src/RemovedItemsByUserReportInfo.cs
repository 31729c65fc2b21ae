/*
 * Holds one removed-item row for a by-user report: the user's id and name, plus the item, its
 * type, price, removal reason and timestamp.
 */
using System;

namespace LormeTia
{
    public class RemovedItemsByUserReportInfo
    {
        public int UserId { get; set; }
        public string LastName { get; set; }
        public string FirstName { get; set; }
        public string ItemName { get; set; }
        public string ItemTypeDescription { get; set; }
        public double Price { get; set; }
        public string RemovedItemReason { get; set; }
        public DateTime TimeDateStamp { get; set; }
    }
}
