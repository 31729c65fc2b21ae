/*
 * Holds one modifier line's name, price, ticket detail id and print text as plain properties.
 */
namespace LormeTia
{

    public class PrepPrinterOrderItemModifiers
    {

        public string ItemName { get; set; }



        public double ItemPrice { get; set; }


        public int TicketDetailsID { get; set; }

        public string PrntText { get; set; }

    }

}
