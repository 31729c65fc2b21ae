/*
 * Holds receipt printer options: cash drawer codes, manual discount text and a tax list, with
 * change notification added by Fody's attribute.
 */
using System;
using System.Collections.Generic;
using PropertyChanged;
using SettingsHelpers;

namespace LormeTia
{

    [AddINotifyPropertyChangedInterface]
    public class ReceiptPrinterSettings
    {
        public ReceiptPrinterSettings()
        {
            // An exception thrown here is passed to ErrorLog.WriteErrorLog and not rethrown, so
            // TaxSettings would be left null.
            try
            {
                TaxSettings = new List<Tax>();
            }
            catch (Exception ex)
            {

                ErrorLog.WriteErrorLog(ex);
            }
        }


        public string CashDrawerCodes { get; set; }


        public string ManualDiscountText { get; set; }


        public List<Tax> TaxSettings { get; set; }

    }
}
