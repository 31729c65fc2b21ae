/*
 * Holds one recalled order as a flat set of auto-properties: identifiers, timestamps, amounts,
 * display text and visibility or enabled flags. No member contains logic, so every value,
 * including the text forms of dates and amounts, is set by a caller and read back unchanged. The
 * imported PropertyChanged namespace belongs to the Fody weaver, which adds event-raising code to
 * the auto-property setters of INotifyPropertyChanged types at build time.
 */
using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// With no constructor, a new instance starts with ints at 0, bools false, strings null and
    /// DateTime values at DateTime.MinValue.
    /// </summary>
    public class OrderRecallList : System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// Identifiers are not validated, and 0 is also the default, so an id of 0 cannot be told
        /// apart from one never assigned.
        /// </summary>
        public int UserId { get; set; }
        public int SplitMethod { get; set; }
        public int CustomerDetailsId { get; set; }
        public int SeatingChartId { get; set; }
        /// <summary>
        /// These DateTime values are stored apart from the strings TimeStarted, TimeElapsed and
        /// LastUpdated, and nothing here updates those strings when a date changes.
        /// </summary>
        public System.DateTime OrderStarted { get; set; }
        public System.DateTime DelayOrderDateTime { get; set; }
        public System.DateTime TimeDateStamp { get; set; }
        public int DeliveryStatus { get; set; }
        public string Notes { get; set; }
        public bool AddGratuityVisible { get; set; }
        public string AdditionalInfo { get; set; }
        public bool Archived { get; set; }
        /// <summary>
        /// BalanceDue is a double while BalanceDueText and OrderTotal are strings, so changing the
        /// number leaves the text as it was; both must be assigned to stay consistent.
        /// </summary>
        public double BalanceDue { get; set; }
        public string BalanceDueText { get; set; }
        /// <summary>
        /// The Visible, Enabled and Icon members are independent. For example, SettleVisible,
        /// SettleCashVisible and SettleCreditVisible can hold any combination, because no code
        /// links them.
        /// </summary>
        public string BarTabAddGratuityButtonIcon { get; set; }
        public bool BarTabAddGratuityVisible { get; set; }
        public double BarTabButtonsRowHeight { get; set; }
        public bool BarTabButtonsVisible { get; set; }
        public string BarTabCancelButtonIcon { get; set; }
        public bool BarTabCancelTabButtonEnabled { get; set; }
        public bool BarTabChangeNameEnabled { get; set; }
        public string BarTabChangeNameIcon { get; set; }
        public string BarTabName { get; set; }
        public string BarTabSignatureSlipButtonIcon { get; set; }
        public bool BarTabSignatureSlipVisible { get; set; }
        public string CashierName { get; set; }
        public bool CombineVisible { get; set; }
        public bool UberEatsVisible { get; set; }
        public string CustomerName { get; set; }
        public int DeliveryAlertColumnWidth { get; set; }
        public bool DrawerReset { get; set; }
        public bool DriverBankVisible { get; set; }
        public bool DriverTransferVisible { get; set; }
        public string HeaderCaption { get; set; }
        public string HeaderStatusBackground { get; set; }
        public string HeaderStatusBorderWidth { get; set; }
        public string HeaderStatusForeground { get; set; }
        public string HeaderStatusText { get; set; }
        public string IconFillColor { get; set; }
        public string IconPathData { get; set; }
        public bool IsBarTab { get; set; }
        public bool IsCheckedIn { get; set; }
        public bool IsDeliveryInProgress { get; set; }
        public bool IsPreAuth { get; set; }
        public string LastUpdated { get; set; }
        public int OrderId { get; set; }
        public string OrderInfoRow1Column1 { get; set; }
        public string OrderTotal { get; set; }
        public string OrderType { get; set; }
        public int OrderTypeId { get; set; }
        public bool RecallVisible { get; set; }
        public string SeatingChartName { get; set; }
        public bool ServerBankVisible { get; set; }
        public string ServerName { get; set; }
        public bool ServerTransferVisible { get; set; }
        public bool SettleCashVisible { get; set; }
        public bool SettleCreditAddGratuityEnabled { get; set; }
        public int SettleCreditAddGratuityTransactionId { get; set; }
        public bool SettleCreditAddGratuityVisible { get; set; }
        public bool SettleCreditVisible { get; set; }
        public bool SettleVisible { get; set; }
        public bool SmsVisible { get; set; }
        public bool SplitVisible { get; set; }
        public string TimeElapsed { get; set; }
        public string TimeStarted { get; set; }
        public bool Void { get; set; }
        public bool VoidVisible { get; set; }
        public bool WebCheckInVisible { get; set; }
        public int WebOrderId { get; set; }
        public bool WebStatusVisible { get; set; }
        public bool UndoSplitEvenVisible { get; set; }
        public bool RecordVisible { get; set; }
        public int OrderStatus { get; set; }
        public int CallCenterTicketId { get; set; }
        public bool Settled { get; set; }
        public int BarTabId { get; set; }
        public bool DelayOrder { get; set; }
        public string Keywords { get; set; }
        public string CustomerNamePhone { get; set; }
        public string CustomerNamePrompt { get; set; }
        public bool OrderHasCreditCardTransactions { get; set; }
        public int PrepTicketCount { get; set; }
        public int DriverId { get; set; }
        public bool IsLate { get; set; }
        public bool LateMessageVisible { get; set; }
        public bool OrderHasOpenTimeSessions { get; set; }
        public int TableStatusId { get; set; }
        public int PosOrderId { get; set; }
        /// <summary>
        /// UberEatsOrderId is a string, unlike the int ids, so an absent value here is null rather
        /// than 0.
        /// </summary>
        public string UberEatsOrderId { get; set; }

        /// <summary>
        /// This event stays null until a handler is attached, so code that raises it must check for
        /// null first.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
    }
}
