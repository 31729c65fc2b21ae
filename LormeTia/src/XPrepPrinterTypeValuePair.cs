/*
 * Holds a description, an integer value and a button position, raising PropertyChanged and then a
 * parameterless SettingUpdated event after each real change. Setters return early when the new
 * value equals the stored one, so neither event fires on an unchanged assignment. The button
 * position is stored as a string and converted back to an integer on every read.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;

namespace LormeTia
{
    public class XPrepPrinterTypeValuePair : System.ComponentModel.INotifyPropertyChanged
    {

        private string _description;
        private int _value;
        private string _buttonPosition;

        public event SettingUpdatedEventHandler SettingUpdated;
        public delegate void SettingUpdatedEventHandler();

        /// <summary>
        /// The constructor goes through the setters, but no handler can be attached yet, so any
        /// notification raised here reaches no one.
        /// </summary>
        public XPrepPrinterTypeValuePair()
        {
            Description = string.Empty;
            Value = 0;
            ButtonPosition = 0;
        }

        public string Description
        {
            get => _description;

            set
            {
                if (string.Equals(_description, value, StringComparison.Ordinal))
                {
                    return;
                }

                _description = value;
                OnPropertyChanged(nameof(Description));
                // SettingUpdated carries no data, so a handler cannot tell which property changed.
                this.SettingUpdated?.Invoke();
            }
        }

        public int Value
        {
            get => _value;

            set
            {
                if (_value == value)
                {
                    return;
                }

                _value = value;
                OnPropertyChanged(nameof(Value));
                this.SettingUpdated?.Invoke()
;
            }
        }

        public int ButtonPosition
        {
            // The setter only ever stores value.ToString(), so for example 3 is kept as "3" and
            // parsed back to 3 here.
            get => Conversions.ToInteger(_buttonPosition);
            set
            {
                // Comparing through the getter checks the parsed integer rather than the stored
                // text.
                if (ButtonPosition == value)
                {
                    return;
                }

                _buttonPosition = value.ToString();
                OnPropertyChanged(nameof(ButtonPosition));
                this.SettingUpdated?.Invoke();
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        protected virtual void OnPropertyChanged(string PropertyName) => PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(PropertyName));
    }
}
