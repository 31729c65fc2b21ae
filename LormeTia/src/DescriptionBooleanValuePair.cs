using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// Stores properties for a description and a bool value pair
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class DescriptionBooleanValuePair
    {
        /// <summary>
        /// Description starts null; Value starts false.
        /// </summary>
        public string Description { get; set; }
        public bool Value { get; set; }
    }

}
