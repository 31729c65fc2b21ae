/*
 * Holds one translated string together with its English source text, language id, screen enum,
 * screen text and its own id. It notifies listeners through PropertyChanged when any of these six
 * values changes. Strings are compared ordinally and the int and enum values with !=, so
 * reassigning the current value raises nothing.
 */
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// Reference class - Class is not the same as Database table class
    /// </summary>
    public class Translation : INotifyPropertyChanged
    {
        private string _englishText;

        private int _languageId;

        /// <summary>
        /// A new instance holds the enum value whose underlying number is 0, whether or not
        /// Enums.eScreenID names such a member.
        /// </summary>
        private Enums.eScreenID _screenId;

        /// <summary>
        /// ScreenIDText is stored separately from ScreenID, and nothing here derives one from the
        /// other. A caller that changes the screen must set both.
        /// </summary>
        private string _screenIdText;

        private string _translatedText;

        private int _translationId;

        public string EnglishText
        {
            get
            {
                return _englishText;
            }
            set
            {
                if (!string.Equals(_englishText, value, System.StringComparison.Ordinal))
                {
                    _englishText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(EnglishText)));
                }
            }
        }

        public int LanguageID
        {
            get
            {
                return _languageId;
            }
            set
            {
                if (_languageId != value)
                {
                    _languageId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(LanguageID)));
                }
            }
        }

        public Enums.eScreenID ScreenID
        {
            get
            {
                return _screenId;
            }
            set
            {
                // Enum values are compared by their underlying number, so two names that share one
                // value count as equal and raise nothing.
                if (_screenId != value)
                {
                    _screenId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ScreenID)));
                }
            }
        }

        public string ScreenIDText
        {
            get
            {
                return _screenIdText;
            }
            set
            {
                if (!string.Equals(_screenIdText, value, System.StringComparison.Ordinal))
                {
                    _screenIdText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ScreenIDText)));
                }
            }
        }

        public string TranslatedText
        {
            get
            {
                return _translatedText;
            }
            set
            {
                // The ordinal check treats text that differs only in case as different, so
                // changing "Hello" to "hello" raises the event.
                if (!string.Equals(_translatedText, value, System.StringComparison.Ordinal))
                {
                    _translatedText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TranslatedText)));
                }
            }
        }

        public int TranslationID
        {
            get
            {
                return _translationId;
            }
            set
            {
                if (_translationId != value)
                {
                    _translationId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TranslationID)));
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChangedEventHandler propertyChangedEventHandler = PropertyChanged;
            // When nothing is subscribed, the setter still stores the value; only the notification
            // is skipped.
            if (!(propertyChangedEventHandler is null))
            {
                propertyChangedEventHandler(this, eventArgs);
            }
        }
    }
}
