/*
 * Holds one open delivery's display state: amounts, customer objects, icon strings, identifiers,
 * timestamps and button flags, as plain auto-properties. Only the constructor does work,
 * pre-creating the customer objects.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using SettingsHelpers;

namespace LormeTia
{
    public class OpenDelivery : INotifyPropertyChanged
    {
        /// <summary>
        /// Customer and CustomerDetails start as new instances so their members can be read at
        /// once; if either constructor throws, the error is logged and any object not yet assigned
        /// stays null.
        /// </summary>
        public OpenDelivery()
        {
            try
            {
                Customer = new Customer();
                CustomerDetails = new CustomerDetail();
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex, MethodBase.GetCurrentMethod().Name, "C:\\Users\\PosUser\\Desktop\\Amigo9\\.Net Projects\\IxdeRia\\Unmapped\\OpenDelivery.cs", 21);
            }
        }

        public double BalanceDue { get; set; }
        public string BalanceDueText { get; set; }
        public bool ButtonIsSelected { get; set; }
        public Customer Customer { get; set; }
        public CustomerDetail CustomerDetails { get; set; }
        public string IconFillColor { get; set; }
        public string IconPathData { get; set; }
        public int OrderId { get; set; }
        public int CallCenterTicketId { get; set; }
        public int OrderItemCount { get; set; }
        /// <summary>
        /// Nothing here derives TimeDateStampText from TimeDateStamp, or BalanceDueText from
        /// BalanceDue; each pair is set separately.
        /// </summary>
        public DateTime TimeDateStamp { get; set; }
        public string TimeDateStampText { get; set; }
        public string TimeElapsed { get; set; }
        public bool SettleButtonVisible { get; set; }
        public bool SettleCashButtonVisible { get; set; }
        public event PropertyChangedEventHandler? PropertyChanged;
    }
}
