using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// Stores properties for a description and a string value pair
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class DescriptionStringValuePair
    {
        /// <summary>
        /// Both Description and Value start null.
        /// </summary>
        public string Description { get; set; }
        public string Value { get; set; }
    }

}
