/*
 * Models one selected modifier group as a bindable object. Every property setter compares the new
 * value with its backing field, stores it only on a change and then raises PropertyChanged with
 * the property's name through OnPropertyChanged. The constructor seeds the two collections and the
 * prefix so they start non-null, while the remaining strings start null and the numbers and flags
 * keep their defaults. Collection-valued properties report only a wholesale replacement, not edits
 * made inside the collection.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Reflection;
using SettingsHelpers;

namespace LormeTia
{
    public class ModifierGroupsSelected : INotifyPropertyChanged
    {
        /// <summary>
        /// Raises PropertyChanged for the given name; when nothing has subscribed, the delegate is
        /// null and the call does nothing. Callers pass string literals, which must match the
        /// property names exactly for bindings to refresh.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged.Invoke(this, new PropertyChangedEventArgs(PropertyName));
            }
        }
        public event PropertyChangedEventHandler? PropertyChanged;
        /// <summary>
        /// Assigns through the setters rather than the fields, so each assignment passes its change
        /// check; with no subscribers yet, the resulting notifications reach nobody.
        /// </summary>
        public ModifierGroupsSelected()
        {
            try
            {
                Modifiers = new List<_Optional>();
                ModifierLevels = new ObservableCollection<OptionalLevel>();
                // Starts the prefix as an empty string rather than null, so it can be concatenated
                // or compared without a null check.
                IngredientsPrefix = "";
            }
            catch (Exception ex)
            {
                // A failure is logged and swallowed, so the object is still created; inside a
                // constructor, GetCurrentMethod().Name yields ".ctor".
                ErrorLog.WriteErrorLog(ex, MethodBase.GetCurrentMethod().Name, "C:\\Users\\PosUser\\Desktop\\Amigo9\\.Net Projects\\IxdeRia\\Unmapped\\ModifierGroupsSelected.cs", 28);
            }
        }

        private int _optionalGroupId;

        public int OptionalGroupId
        {
            get => _optionalGroupId;
            set
            {
                // The early return limits notifications to real changes: with the field at 0,
                // setting 5 raises OptionalGroupId once, and setting 5 again raises nothing. The
                // other setters follow the same pattern.
                if (_optionalGroupId == value) { return; }
                _optionalGroupId = value;
                OnPropertyChanged("OptionalGroupId");
            }
        }

        private string _optionalGroupName;

        public string OptionalGroupName
        {
            get => _optionalGroupName;

            set
            {
                // String == compares contents, so assigning a different instance with equal text
                // raises no event.
                if (_optionalGroupName == value) { return; }
                _optionalGroupName = value;
                OnPropertyChanged("OptionalGroupName");
            }
        }

        private List<_Optional> _modifiers;

        public List<_Optional> Modifiers
        {
            get => _modifiers;

            set
            {
                // List<T> does not override Equals, so this is a reference check: a new list with
                // the same items still notifies, while Add or Remove on the current list raises
                // nothing here.
                if (Equals(_modifiers, value)) { return; }

                _modifiers = value;
                OnPropertyChanged("Modifiers");
            }
        }

        private string _ingredientsPrefix;

        public string IngredientsPrefix
        {
            get => _ingredientsPrefix;

            set
            {
                if (_ingredientsPrefix == value) { return; }
                _ingredientsPrefix = value;
                OnPropertyChanged("IngredientsPrefix");
            }
        }

        private int _ingredientsIncluded;

        public int IngredientsIncluded
        {
            get => _ingredientsIncluded;
            set
            {
                if (_ingredientsIncluded == value) { return; }
                _ingredientsIncluded = value;
                OnPropertyChanged("IngredientsIncluded");
            }
        }

        private bool _mandatory;

        public bool Mandatory
        {
            get => _mandatory;
            set
            {
                if (_mandatory == value) { return; }
                _mandatory = value;
                OnPropertyChanged("Mandatory");
            }
        }

        private bool _exclusive;

        public bool Exclusive
        {
            get => _exclusive;
            set
            {
                if (_exclusive == value) { return; }
                _exclusive = value;
                OnPropertyChanged("Exclusive");
            }
        }

        private int _rows;

        public int Rows
        {
            get => _rows;
            set
            {
                if (_rows == value) { return; }
                _rows = value;
                OnPropertyChanged("Rows");
            }
        }

        private int _columns;

        public int Columns
        {
            get => _columns;
            set
            {
                if (_columns == value) { return; }
                _columns = value;
                OnPropertyChanged("Columns");
            }
        }

        private ObservableCollection<OptionalLevel> _modifierLevels;

        public ObservableCollection<OptionalLevel> ModifierLevels
        {
            get => _modifierLevels;
            set
            {
                // This is the same reference check as Modifiers; edits to items inside the
                // collection surface through the collection's own CollectionChanged event instead
                // of this one.
                if (Equals(_modifierLevels, value)) { return; }

                _modifierLevels = value;
                OnPropertyChanged("ModifierLevels");
            }
        }

        private double _maximumAllowed;
        public double MaximumAllowed
        {
            get => _maximumAllowed;
            set
            {
                // Double equality treats NaN as unequal to itself, so assigning NaN again notifies
                // every time.
                if (_maximumAllowed == value) { return; }
                _maximumAllowed = value;
                OnPropertyChanged("MaximumAllowed");
            }
        }

        private int _preventDuplicateModifierLevels;
        public int PreventDuplicateModifierLevels
        {
            get => _preventDuplicateModifierLevels;
            set
            {
                if (_preventDuplicateModifierLevels == value) { return; }
                _preventDuplicateModifierLevels = value;
                OnPropertyChanged("PreventDuplicateModifierLevels");
            }
        }


        // summary:
        //     Exclusive Icon foreground color
        public string ExclusiveIconForeground
        {
            get => _exclusiveIconForeground;

            set
            {
                if (_exclusiveIconForeground == value) { return; }
                _exclusiveIconForeground = value;
                OnPropertyChanged("ExclusiveIconForeground");
            }
        }
        // summary:
        //     Exclusive Icon background color
        public string ExclusiveIconBackground
        {
            get => _exclusiveIconBackground;

            set
            {
                if (_exclusiveIconBackground == value) { return; }
                _exclusiveIconBackground = value;
                OnPropertyChanged("ExclusiveIconBackground");
            }
        }

        public string dnForeground
        {
            get => _dnForeground;

            set
            {
                if (_dnForeground == value) { return; }
                _dnForeground = value;
                OnPropertyChanged("dnForeground");
            }
        }
        public string dnBackground
        {
            get => _dnBackground;

            set
            {
                if (_dnBackground == value) { return; }
                _dnBackground = value;
                OnPropertyChanged("dnBackground");
            }
        }

        /// <summary>
        /// These are the backing fields for the four colour properties above, declared after them;
        /// they start null.
        /// </summary>
        private string _exclusiveIconForeground;
        private string _exclusiveIconBackground;
        private string _dnBackground;
        private string _dnForeground;
    }
}
