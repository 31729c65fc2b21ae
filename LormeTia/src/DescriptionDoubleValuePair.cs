using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// Stores properties for a description and a double value pair
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class DescriptionDoubleValuePair
    {
        /// <summary>
        /// Description starts null; Value starts at zero.
        /// </summary>
        public string Description { get; set; }
        public double Value { get; set; }
    }
}
