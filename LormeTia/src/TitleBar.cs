/*
 * Stores fifteen independent bool flags and reports each change through PropertyChanged. Every
 * setter follows the same steps: it compares the new bool with its field, and only when they
 * differ stores it and raises the event named with nameof. The flags share no state and no setter
 * touches another flag, so turning Visibility off leaves every other flag as it was. The class
 * only holds the settings; acting on them is left to whoever listens.
 */
using System;
using System.ComponentModel;

namespace LormeTia
{
    /// <summary>
    /// Reference class - Class is not the same as Database table class
    /// </summary>
    public class TitleBar : INotifyPropertyChanged
    {
        /// <summary>
        /// As bool fields, all flags start false on a new instance, and no event is raised for that
        /// starting state. A listener sees a flag only after a setter flips it.
        /// </summary>
        private bool _visibility;

        private bool _dateTime;

        private bool _businessName;

        private bool _minimizeButton;

        private bool _maximizeButton;

        private bool _closeButton;

        private bool _powerButton;

        private bool _backOfficeButton;

        private bool _databaseUpdateButton;

        private bool _employeeMessagesButton;

        private bool _helpButton;

        private bool _databaseSettingsButton;

        private bool _themeEditorButton;

        private bool _screenCaptureButton;

        private bool _notificationsBottom;

        public bool Visibility
        {
            get
            {
                return _visibility;
            }
            set
            {
                // Assigning the value already held does nothing. Setting Visibility to true twice
                // raises PropertyChanged once, on the first assignment.
                if (_visibility != value)
                {
                    _visibility = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(Visibility)));
                }
            }
        }

        /// <summary>
        /// Inside this class, the simple name DateTime in an expression resolves to this bool
        /// property rather than to System.DateTime. Code here that needs the date type, such as its
        /// Now member, must write System.DateTime.
        /// </summary>
        public bool DateTime
        {
            get
            {
                return _dateTime;
            }
            set
            {
                if (_dateTime != value)
                {
                    _dateTime = value;
                    // nameof here yields the string "DateTime", which is the name listeners
                    // receive in the event arguments.
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(DateTime)));
                }
            }
        }

        public bool BusinessName
        {
            get
            {
                return _businessName;
            }
            set
            {
                if (_businessName != value)
                {
                    _businessName = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(BusinessName)));
                }
            }
        }

        public bool MinimizeButton
        {
            get
            {
                return _minimizeButton;
            }
            set
            {
                if (_minimizeButton != value)
                {
                    _minimizeButton = value;
                    // The event name comes from nameof, so renaming a property also changes the
                    // name sent to listeners. Bindings that refer to it by a string must change
                    // with it.
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(MinimizeButton)));
                }
            }
        }

        public bool MaximizeButton
        {
            get
            {
                return _maximizeButton;
            }
            set
            {
                if (_maximizeButton != value)
                {
                    _maximizeButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(MaximizeButton)));
                }
            }
        }

        public bool CloseButton
        {
            get
            {
                return _closeButton;
            }
            set
            {
                if (_closeButton != value)
                {
                    _closeButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(CloseButton)));
                }
            }
        }

        /// <summary>
        /// PowerButton, like the other button flags, is only stored. Nothing in the class reacts to
        /// it being true or false beyond sending the notification.
        /// </summary>
        public bool PowerButton
        {
            get
            {
                return _powerButton;
            }
            set
            {
                if (_powerButton != value)
                {
                    _powerButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(PowerButton)));
                }
            }
        }

        public bool BackOfficeButton
        {
            get
            {
                return _backOfficeButton;
            }
            set
            {
                if (_backOfficeButton != value)
                {
                    _backOfficeButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(BackOfficeButton)));
                }
            }
        }

        public bool DatabaseUpdateButton
        {
            get
            {
                return _databaseUpdateButton;
            }
            set
            {
                if (_databaseUpdateButton != value)
                {
                    _databaseUpdateButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(DatabaseUpdateButton)));
                }
            }
        }

        public bool EmployeeMessagesButton
        {
            get
            {
                return _employeeMessagesButton;
            }
            set
            {
                if (_employeeMessagesButton != value)
                {
                    _employeeMessagesButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(EmployeeMessagesButton)));
                }
            }
        }

        public bool HelpButton
        {
            get
            {
                return _helpButton;
            }
            set
            {
                if (_helpButton != value)
                {
                    _helpButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(HelpButton)));
                }
            }
        }

        public bool DatabaseSettingsButton
        {
            get
            {
                return _databaseSettingsButton;
            }
            set
            {
                if (_databaseSettingsButton != value)
                {
                    _databaseSettingsButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(DatabaseSettingsButton)));
                }
            }
        }

        public bool ThemeEditorButton
        {
            get
            {
                return _themeEditorButton;
            }
            set
            {
                if (_themeEditorButton != value)
                {
                    _themeEditorButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ThemeEditorButton)));
                }
            }
        }

        public bool ScreenCaptureButton
        {
            get
            {
                return _screenCaptureButton;
            }
            set
            {
                if (_screenCaptureButton != value)
                {
                    _screenCaptureButton = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ScreenCaptureButton)));
                }
            }
        }

        /// <summary>
        /// NotificationsBottom is set and reported the same way as the button flags, with no link
        /// to Visibility or any other flag.
        /// </summary>
        public bool NotificationsBottom
        {
            get
            {
                return _notificationsBottom;
            }
            set
            {
                if (_notificationsBottom != value)
                {
                    _notificationsBottom = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(NotificationsBottom)));
                }
            }
        }

        /// <summary>
        /// Handlers attached here are called synchronously from the setter, on the thread that
        /// assigned the property, before the setter returns.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// This method is protected, so a derived class can raise change notices, for example for a
        /// property it adds, through the same null-checked path.
        /// </summary>
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // Taking a local copy of the delegate keeps the null check and the call on the same
            // value even if a handler is removed in between.
            PropertyChangedEventHandler propertyChangedEventHandler = PropertyChanged;
            if (!(propertyChangedEventHandler is null))
            {
                propertyChangedEventHandler(this, eventArgs);
            }
        }
    }
}
