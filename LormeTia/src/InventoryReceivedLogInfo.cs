/*
 * Carries one received-inventory log row for display: preformatted text fields next to the numeric
 * UnitCost, QtyReceived and TotalCost, plus the underlying InventoryReceived record. TotalCost is
 * stored as given and is never derived here.
 */
using SettingsHelpers;
using System;
using System.Runtime.CompilerServices;
using PropertyChanged;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class InventoryReceivedLogInfo
    {
        public string CostText { get; set; }
        public string InventoryItemNameText { get; set; }
        public InventoryReceived InventoryReceived { get; set; }
        public string ReceivedText { get; set; }
        public string RemainingText { get; set; }
        public string SupplierNameText { get; set; }
        public string UnitNameText { get; set; }
        public string UserNameText { get; set; }
        public double UnitCost { get; set; }
        public double QtyReceived { get; set; }
        public double TotalCost { get; set; }


        /// <summary>
        /// The constructor creates an empty InventoryReceived so that callers get a non-null
        /// record. If that construction throws, the exception is logged through
        /// ErrorLog.WriteErrorLog and swallowed, and InventoryReceived is left null.
        /// </summary>
        public InventoryReceivedLogInfo()
        {
            try
            {
                InventoryReceived = new InventoryReceived();
                
            }
            catch (Exception e)
            {
                ErrorLog.WriteErrorLog(e);
            }
        }
    }

}
