/*
 * Holds a driver's running figures as bindable properties that raise PropertyChanged whenever a
 * value actually changes. Each setter compares the new value with the stored one and returns early
 * when they are equal, so assigning the same value twice raises no event. Only AverageOrderTotal
 * and BusinessDayTotal keep a text twin in step: each writes its ToString() result into the
 * matching Text property before announcing itself, and callers set the other number and text pairs
 * separately. Event names are passed as string literals, so renaming a property also means
 * changing the literal, or listeners stop matching it.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class DriverStatistics : INotifyPropertyChanged
    {
        private double _averageOrderTotal;

        private double _businessDayTotal;

        private string averageOrderTotalText;

        private int averageTurnaround;

        private string averageTurnaroundText;

        private int businessDayCount;

        private string businessDayTotalText;

        private bool checkInButtonEnabled;

        private int currentCount;

        private string currentCountText;

        private double currentTotal;

        private string currentTotalText;

        private string xml;

        /// <summary>
        /// Setting 12.5 stores 12.5 and then sets AverageOrderTotalText to 12.5.ToString(), which
        /// follows the current culture ("12.5", or "12,5" under a comma-decimal culture);
        /// AverageOrderTotalText is raised before AverageOrderTotal.
        /// </summary>
        public double AverageOrderTotal
        {
            get
            {
                return _averageOrderTotal;
            }
            set
            {

                // Doubles are compared exactly: a value that differs only in its last bit counts
                // as a change, and NaN never equals itself, so assigning NaN raises both events
                // every time.
                if (_averageOrderTotal == value)
                    return;
                _averageOrderTotal = value;
                AverageOrderTotalText = _averageOrderTotal.ToString();
                OnPropertyChanged("AverageOrderTotal");

            }
        }

        public string AverageOrderTotalText
        {
            get
            {

                return averageOrderTotalText;

            }
            set
            {
                {
                    // Ordinal comparison treats null and null as equal, so clearing text that is
                    // already null raises nothing, while null and "" count as different.
                    if (string.Equals(averageOrderTotalText, value, StringComparison.Ordinal))
                        return;
                    averageOrderTotalText = value;
                    OnPropertyChanged("AverageOrderTotalText");
                }
            }
        }

        /// <summary>
        /// Not linked to AverageTurnaroundText; changing this integer leaves the text as it was
        /// until a caller sets it.
        /// </summary>
        public int AverageTurnaround
        {
            get
            {
                return averageTurnaround;
            }
            set
            {
                {
                    if (averageTurnaround == value)
                        return;
                    averageTurnaround = value;
                    OnPropertyChanged("AverageTurnaround");


                }
            }
        }

        public string AverageTurnaroundText
        {
            get
            {

                return averageTurnaroundText;

            }
            set
            {
                {
                    if (string.Equals(averageTurnaroundText, value, StringComparison.Ordinal))
                        return;
                    averageTurnaroundText = value;
                    OnPropertyChanged("AverageTurnaroundText");
                }
            }

        }

        public int BusinessDayCount
        {
            get
            {
                return businessDayCount;
            }
            set
            {
                {
                    if (businessDayCount == value)
                        return;
                    businessDayCount = value;
                    OnPropertyChanged("BusinessDayCount");


                }
            }
        }

        public double BusinessDayTotal
        {
            get
            {
                return _businessDayTotal;
            }
            set
            {

                if (_businessDayTotal == value)
                    return;
                _businessDayTotal = value;
                // Follows the AverageOrderTotal pattern: the text is refreshed from the
                // culture-dependent ToString(), and its event fires before BusinessDayTotal's own.
                BusinessDayTotalText = _businessDayTotal.ToString();
                OnPropertyChanged("BusinessDayTotal");

            }
        }

        public string BusinessDayTotalText
        {
            get
            {

                return businessDayTotalText;

            }
            set
            {
                {
                    if (string.Equals(businessDayTotalText, value, StringComparison.Ordinal))
                        return;
                    businessDayTotalText = value;
                    OnPropertyChanged("BusinessDayTotalText");
                }
            }
        }

        public bool CheckInButtonEnabled
        {
            get
            {
                return checkInButtonEnabled;
            }
            set
            {
                {
                    if (checkInButtonEnabled == value)
                        return;
                    checkInButtonEnabled = value;
                    OnPropertyChanged("CheckInButtonEnabled");


                }
            }
        }

        /// <summary>
        /// Like CurrentTotal, this setter does not touch its Text counterpart; a bound view shows
        /// matching values only if the caller assigns both.
        /// </summary>
        public int CurrentCount
        {
            get
            {
                return currentCount;
            }
            set
            {
                {
                    if (currentCount == value)
                        return;
                    currentCount = value;
                    OnPropertyChanged("CurrentCount");


                }
            }
        }

        public string CurrentCountText
        {
            get
            {

                return currentCountText;

            }
            set
            {
                {
                    if (string.Equals(currentCountText, value, StringComparison.Ordinal))
                        return;
                    currentCountText = value;
                    OnPropertyChanged("CurrentCountText");
                }
            }

        }

        public double CurrentTotal
        {
            get
            {
                return currentTotal;
            }
            set
            {
                {
                    if (currentTotal == value)
                        return;
                    currentTotal = value;
                    OnPropertyChanged("CurrentTotal");


                }
            }
        }

        public string CurrentTotalText
        {
            get
            {

                return currentTotalText;

            }
            set
            {
                {
                    if (string.Equals(currentTotalText, value, StringComparison.Ordinal))
                        return;
                    currentTotalText = value;
                    OnPropertyChanged("CurrentTotalText");
                }
            }
        }

        /// <summary>
        /// Stored and compared as an ordinary string; nothing here parses or validates its
        /// contents.
        /// </summary>
        public string Xml
        {
            get
            {

                return xml;

            }
            set
            {
                {
                    if (string.Equals(xml, value, StringComparison.Ordinal))
                        return;
                    xml = value;
                    OnPropertyChanged("Xml");
                }
            }
        }

        /// <summary>
        /// Virtual so that a subclass can change how notifications are raised; it does nothing when
        /// no handler is attached.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
        }
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
