using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// Stores the lowest and the highest of a set of integers, such as a range of order ids.
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class IntegerMinMaxValuePair
    {
        public int MinValue { get; set; }
        public int MaxValue { get; set; }
    }
}
