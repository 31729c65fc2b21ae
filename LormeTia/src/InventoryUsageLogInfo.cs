/*
 * Holds one inventory usage log entry as ready-formatted strings next to the InventoryUsageInfo
 * record it describes, which is created in the constructor. Every text property has a hand-written
 * setter that ignores a repeat value and otherwise stores it and calls NotifyPropertyChanged. That
 * method names the property through CallerMemberName and raises PropertyChanged to any subscriber.
 * The class carries the PropertyChanged weaver attribute while also implementing the interface
 * itself.
 */
using System;
using System.ComponentModel;
using SettingsHelpers;
using System.Runtime.CompilerServices;
using PropertyChanged;
namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class InventoryUsageLogInfo : INotifyPropertyChanged
    {
        /// <summary>
        /// The backing fields are written only by their property setters in this class, which keeps
        /// every change paired with a notification.
        /// </summary>
        private string _CostText;

        private string _InventoryItemNameText;

        private string _ItemPriceText;

        private string _ItemTypeText;

        private string _OrderIdText;

        private string _QtySoldText;

        private string _QtyUsedText;

        private string _UnitNameText;

        private string _UsedText;

        private string _UserNameText;

        /// <summary>
        /// If building the nested record throws, the exception goes to the error log and is
        /// swallowed. The object is still returned but InventoryUsage stays null, so readers of
        /// that property have to allow for it.
        /// </summary>
        public InventoryUsageLogInfo()
        {
            try
            {
                InventoryUsage = new InventoryUsageInfo();
            }
            catch (Exception ex)
            {
                SettingsHelpers.ErrorLog.WriteErrorLog(ex);
            }
        }

        public string CostText
        {
            get
            {
                return _CostText;
            }
            set
            {
                // The static string.Equals compares ordinally and accepts nulls, so assigning the
                // same text, or null over null, returns here without an event, while a change only
                // in letter case still counts as a change.
                if (string.Equals(_CostText, value))
                    return;
                _CostText = value;
                NotifyPropertyChanged();
            }
        }

        public string InventoryItemNameText
        {
            get
            {
                return _InventoryItemNameText;
            }
            set
            {
                if (string.Equals(_InventoryItemNameText, value))
                    return;
                _InventoryItemNameText = value;
                NotifyPropertyChanged();
            }
        }

        /// <summary>
        /// Unlike the text properties, this setter has no equality check or NotifyPropertyChanged
        /// call of its own.
        /// </summary>
        public InventoryUsageInfo InventoryUsage
        {
            get;
            set;
        }

        public string ItemPriceText
        {
            get
            {
                return _ItemPriceText;
            }
            set
            {
                if (string.Equals(_ItemPriceText, value))
                    return;
                _ItemPriceText = value;
                NotifyPropertyChanged();
            }
        }

        public string ItemTypeText
        {
            get
            {
                return _ItemTypeText;
            }
            set
            {
                if (string.Equals(_ItemTypeText, value))
                    return;
                _ItemTypeText = value;
                NotifyPropertyChanged();
            }
        }
        public string OrderIdText
        {
            get
            {
                return _OrderIdText;
            }
            set
            {
                if (string.Equals(_OrderIdText, value))
                    return;
                _OrderIdText = value;
                NotifyPropertyChanged();
            }
        }

        public string QtySoldText
        {
            get
            {
                return _QtySoldText;
            }
            set
            {
                if (string.Equals(_QtySoldText, value))
                    return;
                _QtySoldText = value;
                NotifyPropertyChanged();
            }
        }

        public string QtyUsedText
        {
            get
            {
                return _QtyUsedText;
            }
            set
            {
                if (string.Equals(_QtyUsedText, value))
                    return;
                _QtyUsedText = value;
                NotifyPropertyChanged();
            }
        }

        public string UnitNameText
        {
            get
            {
                return _UnitNameText;
            }
            set
            {
                if (string.Equals(_UnitNameText, value))
                    return;
                _UnitNameText = value;
                NotifyPropertyChanged();
            }
        }

        public string UsedText
        {
            get
            {
                return _UsedText;
            }
            set
            {
                if (string.Equals(_UsedText, value))
                    return;
                _UsedText = value;
                NotifyPropertyChanged();
            }
        }

        public string UserNameText
        {
            get
            {
                return _UserNameText;
            }
            set
            {
                if (string.Equals(_UserNameText, value))
                    return;
                _UserNameText = value;
                NotifyPropertyChanged();
            }
        }
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Called with no argument from inside a setter, CallerMemberName makes propertyName that
        /// setter's property, so CostText's setter raises the event for "CostText" without the name
        /// being typed.
        /// </summary>
        protected void NotifyPropertyChanged([CallerMemberName] string propertyName = "")
        {
            // The handler is read into a local once, so a subscriber removed between the null
            // check and the call cannot turn the invocation into a null reference.
            PropertyChangedEventHandler propertyChanged = PropertyChanged;
            if (propertyChanged != null)
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
