/*
 * Holds an ID, a name and a path-data string, and raises PropertyChanged by hand when any of them
 * is set to a different value. Each setter compares first and returns early on equal input, so
 * assigning the same value again notifies no listener.
 */
using System;

namespace LormeTia
{
    public class DrinkGlassInfo : System.ComponentModel.INotifyPropertyChanged
    {
        int _id;
        string _name;
        string _pathData;

        /// <summary>
        /// The null-conditional invoke means raising with no subscribers does nothing.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName) => PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(PropertyName));
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        public int ID
        {
            get => _id;
            set
            {
                if (_id == value)
                {
                    return;
                }

                _id = value;
                OnPropertyChanged(nameof(ID));
            }
        }

        public string Name
        {
            get => _name;
            set
            {
                // Ordinal comparison is case-sensitive and treats null and empty as different, so
                // changing only letter case or going from null to empty still raises the event.
                if (string.Equals(_name, value, StringComparison.Ordinal))
                {
                    return;
                }

                _name = value;
                OnPropertyChanged(nameof(Name));
            }
        }

        public string PathData
        {
            get => _pathData;
            set
            {
                if (string.Equals(_pathData, value, StringComparison.Ordinal))
                {
                    return;
                }

                _pathData = value;
                OnPropertyChanged(nameof(PathData));
            }
        }
    }

}
