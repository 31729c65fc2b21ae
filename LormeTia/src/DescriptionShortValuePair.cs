using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// Stores properties for a description and a short value pair
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class DescriptionShortValuePair
    {
        /// <summary>
        /// Description starts null; Value is limited to the short range.
        /// </summary>
        public string Description { get; set; }
        public short Value { get; set; }
    }

}
