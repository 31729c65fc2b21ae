/*
 * Pairs a description string with an integer value; nothing is initialized.
 */
namespace MobileEntities.Models
{
    public class IntValuePair
    {
        public string Description { get; set; }
        public int Value { set; get; }
    }
}
