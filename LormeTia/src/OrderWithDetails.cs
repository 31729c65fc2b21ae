/*
 * Pairs one Ticket with its TicketDetail lines, kept in an observable collection that
 * Xamarin.Forms bindings may reach from other threads. The constructor registers the collection
 * for synchronization, and the callback then runs each binding access while holding a lock on the
 * collection. Failures in either place are written to the error log instead of being thrown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using Xamarin.Forms;
using SettingsHelpers;

namespace LormeTia
{
    public class OrderWithDetails : INotifyPropertyChanged
    {
        public Ticket Order { get; set; }
        public ObservableCollection<TicketDetail> OrderDetails { get; set; }
        public OrderWithDetails()
        {
            try
            {
                Order = new Ticket();
                OrderDetails = new ObservableCollection<TicketDetail>();
                // Registration applies to this collection instance only, so a collection later
                // assigned through the public setter is not synchronized.
                BindingBase.EnableCollectionSynchronization(OrderDetails, null, ObservableCollectionCallback);
            }
            catch (Exception ex) { ErrorLog.WriteErrorLog(ex, System.Reflection.MethodInfo.GetCurrentMethod().Name); }
        }

        private void ObservableCollectionCallback(IEnumerable collection, object context, Action accessMethod, bool writeAccess)
        {
            try
            {
                // Other code that edits OrderDetails must lock this same collection object to keep
                // its changes in step with binding access.
                lock (collection)
                {
                    accessMethod?.Invoke();
                }
            }
            catch (Exception ex) { ErrorLog.WriteErrorLog(ex, System.Reflection.MethodInfo.GetCurrentMethod().Name); }
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
