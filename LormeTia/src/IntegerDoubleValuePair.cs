using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// Stores properties for an integer and a double value pair, such as an item id and its
    /// quantity.
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class IntegerDoubleValuePair
    {
        public int IntegerValue { get; set; }
        public double DoubleValue { get; set; }
    }
}
