/*
 * Holds display text for a table and an observable Orders collection of Ticket objects that
 * Xamarin.Forms bindings can read while other threads change it.
 */
using System;
using System.Collections;
using System.Collections.ObjectModel;
using SettingsHelpers;
using Xamarin.Forms;

namespace LormeTia
{
    public class SelectedTableInfo : System.ComponentModel.INotifyPropertyChanged
    {
        public SelectedTableInfo()
        {
            try
            {
                Orders = new ObservableCollection<Ticket>();
                // Every binding access to Orders runs through ObservableCollectionCallback, so
                // writers on other threads must lock on this same collection instance.
                BindingBase.EnableCollectionSynchronization(Orders, null, ObservableCollectionCallback);
            }
            catch (Exception ex)
            {
                // Errors are logged and not rethrown.
                ErrorLog.WriteErrorLog(ex);
            }
        }

        private void ObservableCollectionCallback(IEnumerable collection, object context, Action accessMethod, bool writeAccess)
        {
            try
            {
                // Reads and writes take the same lock, because writeAccess is ignored; a null
                // accessMethod is skipped.
                lock (collection)
                {
                    accessMethod?.Invoke();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }
        /// <summary>
        /// Only the instance created in the constructor is registered; a collection assigned here
        /// later is not.
        /// </summary>
        public ObservableCollection<Ticket> Orders { get; set; }
        public string TableNameText { get; set; }
        public string OrderCountGuestCountText { get; set; }
        public string TimeStartedText { get; set; }
        public string OrdersTotalText { get; set; }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
    }
}
