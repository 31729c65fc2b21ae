/*
 * Groups settings as auto-properties: an enabled flag, a legacy-service flag, a URL, an integer
 * Method, an amount per point, and four bool deduction flags. It declares PropertyChanged to
 * implement INotifyPropertyChanged.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class RewardsServiceSettings : INotifyPropertyChanged
    {
        public bool IsEnabled { get; set; }
        public bool UseLegacyLoyaltyCardService { get; set; }
        public string Url { get; set; }
        /// <summary>
        /// Method is a plain int, and nothing here limits its range.
        /// </summary>
        public int Method { get; set; }
        public double AmountPerPoint { get; set; }
        public bool DeductTax { get; set; }
        public bool DeductSurcharge { get; set; }
        public bool DeductGratuities { get; set; }
        public bool DeductDeliveryCharge { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
