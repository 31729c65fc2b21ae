/*
 * Holds one order line for a prep printer as plain settable properties with no change
 * notification: guest, item, price, quantity, notes, modifiers, printer id and print text.
 */
using System.Collections.Generic;

namespace LormeTia
{

    public class PrepPrinterOrderItem
    {

        public int GuestID { get; set; }

        public string GuestName { get; set; }

        public int ItemId { get; set; }

        public string ItemName { get; set; }

        public string ItemNotes { get; set; }



        public double ItemPrice { get; set; }



        public double ItemQty { get; set; }
        public int ItemTypeId { get; set; }


        /// <summary>
        /// Nothing initialises this list, so it stays null until a caller assigns one.
        /// </summary>
        public List<PrepPrinterOrderItemModifiers> Modifiers { get; set; }



        public int TicketDetailsID { get; set; }


        public int PrinterId { get; set; }

        public string PrntText { get; set; }

    }

}
