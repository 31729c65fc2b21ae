/*
 * Holds one removed-item row for a by-order-type report: item name, type description, price,
 * removal reason, timestamp and order type.
 */
using System;

namespace LormeTia
{
    public class RemovedItemsByOrderTypeReportInfo
    {
      public string ItemTypeDescription { get; set; }
      public double Price { get; set; }
      public string RemovedItemReason { get; set; }
      public DateTime TimeDateStamp { get; set; }
      public string ItemName { get; set; }
      public string OrderType { get; set; }
    }

}
