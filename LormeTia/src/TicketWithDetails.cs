/*
 * Pairs a Ticket with its detail lines in an ObservableCollection, and the constructor creates
 * both so neither starts out null.
 */
using System;
using PropertyChanged;
using SettingsHelpers;
using System.Collections.ObjectModel;

namespace LormeTia
{
    public class TicketWithDetails
    {
        public Ticket Ticket { get; set; }
        public ObservableCollection<TicketDetail> TicketDetails { get; set; }

        public TicketWithDetails()
        {
            try
            {
                Ticket = new Ticket();
                TicketDetails = new ObservableCollection<TicketDetail>();
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }
    }
}
