/*
 * Pairs a Discount with a separate numeric amount, and Fody's attribute adds change notification
 * to both properties.
 */
using System.Runtime.CompilerServices;
using CommunityToolkit.Mvvm.Input;
using PropertyChanged;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class PreTaxDiscount
    {
        public PreTaxDiscount()
        {
            // Creating the Discount here means a new instance never exposes a null Discount; it
            // starts at zero with an empty name.
            Discount = new Discount
            {
                Amount = 0,
                DiscountName = ""
            };
            Amount = 0;
        }

        public Discount Discount { get; set; }

        public double Amount { get; set; }

    }

}
