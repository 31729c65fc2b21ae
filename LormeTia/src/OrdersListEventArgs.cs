/*
 * Event arguments that carry a ticket id and a string naming the action taken on the orders list.
 * The constructor sets both values, and the properties can change them later.
 */
using System;

namespace LormeTia
{
    public class OrdersListEventArgs : EventArgs
    {
        private int _TicketId;
        private string _ordersListAction;
        
        public OrdersListEventArgs(int TicketId, string OrdersListAction)
        {
            try
            {
                _TicketId = TicketId;
                _ordersListAction = OrdersListAction;

             }
            catch (Exception)
            {

                
            }
        }

    
        public int TicketId {
            get
            {
                return _TicketId;
            }
            set
            {
                _TicketId = value;
            }
        }
        /// <summary>
        /// This is a free-form string, and no value is checked here, so the code that raises the
        /// event and the code that handles it must agree on the strings used.
        /// </summary>
        public string OrdersListAction
        {
            get
            {
                return _ordersListAction;
            }
            set
            {
                _ordersListAction = value;
            }
        }
            
    }
}
