/*
 * Holds five tip amounts and one percentage text as bindable values, and raises PropertyChanged
 * whenever one of them actually changes. Each of the six setters compares the incoming value with
 * its backing field. Only when they differ does it store the value and call OnPropertyChanged with
 * the property's name. No property is computed from another, so the class does no arithmetic, and
 * callers must assign every figure themselves.
 */
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// Reference class - Class is not the same as Database table class
    /// </summary>
    public class TipsDeclarationInfo : INotifyPropertyChanged
    {
        /// <summary>
        /// The five doubles are independent. Assigning TipableSales does not recompute
        /// TotalTipsMinimum, CashTipsMinimum or any other field, so a caller that changes sales
        /// must also set the amounts that depend on it.
        /// </summary>
        private double _tipableSales;

        private double _totalTipsMinimum;

        private double _nonCashTips;

        private double _cashTipsMinimum;

        private double _cashTipsDeclared;

        private string _totalMinimumPercentageText;

        public double TipableSales
        {
            get
            {
                return _tipableSales;
            }
            set
            {
                // Doubles are compared with !=, so 0.0 and -0.0 count as equal and raise nothing.
                // NaN never equals itself, so assigning NaN raises the event on every assignment.
                if (_tipableSales != value)
                {
                    _tipableSales = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TipableSales)));
                }
            }
        }

        public double TotalTipsMinimum
        {
            get
            {
                return _totalTipsMinimum;
            }
            set
            {
                if (_totalTipsMinimum != value)
                {
                    _totalTipsMinimum = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TotalTipsMinimum)));
                }
            }
        }

        public double NonCashTips
        {
            get
            {
                return _nonCashTips;
            }
            set
            {
                if (_nonCashTips != value)
                {
                    _nonCashTips = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(NonCashTips)));
                }
            }
        }

        public double CashTipsMinimum
        {
            get
            {
                return _cashTipsMinimum;
            }
            set
            {
                if (_cashTipsMinimum != value)
                {
                    _cashTipsMinimum = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(CashTipsMinimum)));
                }
            }
        }

        public double CashTipsDeclared
        {
            get
            {
                return _cashTipsDeclared;
            }
            set
            {
                if (_cashTipsDeclared != value)
                {
                    _cashTipsDeclared = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(CashTipsDeclared)));
                }
            }
        }

        public string TotalMinimumPercentageText
        {
            get
            {
                return _totalMinimumPercentageText;
            }
            set
            {
                // Ordinal comparison is case-sensitive and exact. Changing "10%" to "10 %", or
                // null to an empty string, raises the event, while assigning null over null does
                // not.
                if (!string.Equals(_totalMinimumPercentageText, value, System.StringComparison.Ordinal))
                {
                    _totalMinimumPercentageText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TotalMinimumPercentageText)));
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // The delegate is read into a local first, so a handler removed between the null check
            // and the call cannot leave a null to invoke. With no subscribers nothing happens.
            PropertyChangedEventHandler propertyChangedEventHandler = PropertyChanged;
            if (!(propertyChangedEventHandler is null))
            {
                propertyChangedEventHandler(this, eventArgs);
            }
        }
    }
}
