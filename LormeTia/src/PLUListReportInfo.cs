/*
 * Data holder pairing an item name with a double price and an integer PLU.
 */
namespace LormeTia
{
    public class PLUListReportInfo
    {
        public string ItemName { get; set; }
        public double Price { get; set; }
        public int PLU { get; set; }
    }
}
