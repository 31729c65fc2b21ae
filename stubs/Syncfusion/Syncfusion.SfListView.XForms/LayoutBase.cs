// Stand-in for Syncfusion.ListView.XForms.LayoutBase (Syncfusion.SfListView.XForms, not served here): the base
// of the layouts by which SfListView lays its item views out.
using System;
using Xamarin.Forms;

namespace Syncfusion.ListView.XForms
{
    public abstract class LayoutBase : BindableObject
    {
        internal event EventHandler LayoutChanged;

        protected void OnLayoutChanged() => LayoutChanged?.Invoke(this, EventArgs.Empty);

        /// <summary>Brings the row at the index into view; every row is shown here already.</summary>
        public void ScrollToRowIndex(int rowIndex, bool disableAnimation)
        {
        }
    }
}
