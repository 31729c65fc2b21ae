using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// Stores properties for a description and an integer value pair
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class DescriptionIntegerValuePair
    {
        /// <summary>
        /// The constructor gives Description an empty string so bindings never see null.
        /// </summary>
        public DescriptionIntegerValuePair()
        {
            Description = string.Empty;
            Value = 0;
            ButtonPosition = 0;
        }

        public string Description { get; set; }
        public int Value { get; set; }
        public int ButtonPosition { get; set; }


    }
}
