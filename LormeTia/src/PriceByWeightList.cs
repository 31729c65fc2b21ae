/*
 * Holds a price, a weight multiplier and a suffix string for a regular item id, and Fody's
 * attribute adds change notification.
 */
using PropertyChanged;

namespace LormeTia
{

    [AddINotifyPropertyChangedInterface]
    public class PriceByWeightList
    {

        public double Price { get; set; }



        public double PriceByWeightMultiplier { get; set; }




        public string PriceByWeightSuffix { get; set; }


        public int RegularItemId { get; set; }





    }

}
