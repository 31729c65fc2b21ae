using LanviVel.Converters;
using Xamarin.Forms;

namespace LanviVel
{
    /// <summary>
    /// Shared converter instances that XAML takes with x:Static.
    /// </summary>
    public static class GlobalInstances
    {
        /// <summary>True when a count is zero (nothing there yet), false otherwise.</summary>
        public static readonly IValueConverter CountToBoolInvConverter = new EqualsZeroBoolean();
    }
}
