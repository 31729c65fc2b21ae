/*
 * Holds the display state of one button: background, foreground and icon strings, an enabled flag
 * and a numeric id. It raises PropertyChanged when any of these changes. String setters compare
 * ordinally and the bool and int setters use !=, so only a real change stores the value and
 * notifies.
 */
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// Reference class - Class is not the same as Database table class
    /// </summary>
    public class TransactionButton : INotifyPropertyChanged
    {
        /// <summary>
        /// The background, foreground and icon values are kept as plain strings and are never
        /// parsed or checked here, so any text, including null, is accepted.
        /// </summary>
        private string _buttonBackground;

        private bool _buttonEnabled;

        private string _buttonForeground;

        private string _buttonIcon;

        /// <summary>
        /// ButtonId starts at 0 on a new instance, so setting it to 0 raises nothing because the
        /// value did not change.
        /// </summary>
        private int _buttonId;

        public string ButtonBackground
        {
            get
            {
                return _buttonBackground;
            }
            set
            {
                // Ordinal comparison makes the check case-sensitive, so "Red" replacing "red"
                // counts as a change and raises the event.
                if (!string.Equals(_buttonBackground, value, System.StringComparison.Ordinal))
                {
                    _buttonBackground = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonBackground)));
                }
            }
        }

        public bool ButtonEnabled
        {
            get
            {
                return _buttonEnabled;
            }
            set
            {
                if (_buttonEnabled != value)
                {
                    _buttonEnabled = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonEnabled)));
                }
            }
        }

        public string ButtonForeground
        {
            get
            {
                return _buttonForeground;
            }
            set
            {
                if (!string.Equals(_buttonForeground, value, System.StringComparison.Ordinal))
                {
                    _buttonForeground = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonForeground)));
                }
            }
        }

        public string ButtonIcon
        {
            get
            {
                return _buttonIcon;
            }
            set
            {
                if (!string.Equals(_buttonIcon, value, System.StringComparison.Ordinal))
                {
                    _buttonIcon = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonIcon)));
                }
            }
        }

        public int ButtonId
        {
            get
            {
                return _buttonId;
            }
            set
            {
                if (_buttonId != value)
                {
                    _buttonId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonId)));
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChangedEventHandler propertyChangedEventHandler = PropertyChanged;
            // With no handler attached the delegate is null, and raising a change does nothing.
            if (!(propertyChangedEventHandler is null))
            {
                propertyChangedEventHandler(this, eventArgs);
            }
        }
    }
}
