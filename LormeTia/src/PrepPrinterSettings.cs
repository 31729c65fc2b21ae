/*
 * Gathers prep-printer options: a list of per-device settings, a font size, cash drawer codes,
 * many switches for the header, footer and line fields the remote printer prints, line-feed counts
 * and label strings. Fody's attribute adds change notification to every property. There is no
 * constructor, so the list and all strings start null, numbers start at zero and switches start
 * false.
 */
using System.Collections.Generic;
using PropertyChanged;
using SettingsHelpers;


namespace LormeTia
{

    [AddINotifyPropertyChangedInterface]
    public class PrepPrinterSettings
    {
        /// <summary>
        /// Starts null, so a caller must assign a list before iterating it.
        /// </summary>
        public List<PrepPrinterDeviceSetting> PrepPrinterDeviceSettings { get; set; }

        public int BlockCharacterFontSize { get; set; }
        public string CashDrawerCodes { get; set; }

        public bool PrintMenuItemRed { get; set; }

        public bool RemotePrinterMenuItemLine { get; set; }

        public bool PrintOptionalRed { get; set; }

        public bool RemoteDisplayEnabled { get; set; }

        /// <summary>
        /// This count is independent of RemoteDisplayEnabled, and nothing here makes one follow the
        /// other.
        /// </summary>
        public int RemoteDisplays { get; set; }

        /// <summary>
        /// The top and bottom line-feed counts have no range check, so any int, including a
        /// negative one, is stored as given.
        /// </summary>
        public int RemoteLineFeedsBottom { get; set; }

        public int RemoteLineFeedsTop { get; set; }

        public bool RemotePrintBarTabName { get; set; }

        public bool RemotePrintCustomerInfo { get; set; }

        public bool RemotePrinterFooterCustomerName { get; set; }

        public bool RemotePrinterFooterTotalGuests { get; set; }

        public bool RemotePrinterHeaderCustomerName { get; set; }

        public bool RemotePrinterHeaderOrderType { get; set; }

        public bool RemotePrinterHeaderPrinterName { get; set; }

        public bool RemotePrinterHeaderServerName { get; set; }

        public bool RemotePrinterHeaderTableName { get; set; }

        public bool RemotePrinterHeaderTotalGuests { get; set; }

        public bool RemotePrinterMenuItemLineFeed { get; set; }

        public bool RemotePrintFooterOrderType { get; set; }

        public bool RemotePrintFooterPrinterName { get; set; }

        public bool RemotePrintFooterServerName { get; set; }

        public bool RemotePrintFooterTableName { get; set; }

        public bool RemotePrintFooterTime { get; set; }

        public bool RemotePrintGuestId { get; set; }

        public bool RemotePrintHeaderTime { get; set; }

        /// <summary>
        /// None of the upper-case *_TEXT label strings gets a default here, so each one stays null
        /// until it is assigned.
        /// </summary>
        public string GUEST_TEXT { get; set; }

        public string CUSTOMERINFORMATION_TEXT { get; set; }

        public string CUSTOMER_TEXT { get; set; }

        public string TABLE_TEXT { get; set; }
        public string SERVER_TEXT { get; set; }

        public string GUESTS_TEXT { get; set; }

        public string REMOVEITEM_TEXT { get; set; }

        public string DONOTMAKE_TEXT { get; set; }
        public string DELAYORDER_TEXT { get; set; }
        public string START_TEXT { get; set; }
        public string ORDERNOTES_TEXT { get; set; }


        public string WEBORDER_TEXT { get; set; }
        public string BARTAB_TEXT { get; set; }

    }
}
