/*
 * Liability report view data: money totals, button states, a background colour, report text and
 * open orders, with change notifications added by the PropertyChanged weaver attribute.
 */
using System.Collections.ObjectModel;
using PropertyChanged;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class LiabilityReportInfo
    {
        /// <summary>
        /// OpenOrders starts as an empty collection, so callers can add or bind without a null
        /// check.
        /// </summary>
        public LiabilityReportInfo()
        {
            OpenOrders = new ObservableCollection<LiabilityReportOpenOrderInfo>();
        }

        public double AlreadyPaid { get; set; }

        public double CreditCardFees { get; set; }

        public double DeliveryCharges { get; set; }

        public bool DepositButtonEnabled { get; set; }

        public bool EndShiftButtonEnabled { get; set; }

        public double Liability { get; set; }

        public string LiabilityText { get; set; }

        public double MandatoryGratuities { get; set; }

        public double NonCashGratuities { get; set; }

        public string BackgroundColor { get; set; }

        public ObservableCollection<LiabilityReportOpenOrderInfo> OpenOrders { get; set; }

        public string Report { get; set; }
    }
}
