using CommunityToolkit.Mvvm.ComponentModel;

namespace LanviVel.ViewModels.OrderEntry.GuestCheck
{
    /// <summary>
    /// View model of an open or closed check; the order totals view binds to its totals part.
    /// </summary>
    public class OpenCloseCheckViewModel : ObservableObject
    {
        private object orderTotalsVM;

        /// <summary>The view model of the check's totals, which the order totals view shows.</summary>
        public object OrderTotalsVM
        {
            get => orderTotalsVM;
            set => SetProperty(ref orderTotalsVM, value);
        }
    }
}
