// Stand-in for Syncfusion.DataSource.DataSource (Syncfusion.DataSource, not served here): the items
// that a list shows, in the order shown (no sorting, grouping or filtering is asked of it here).
using System.Collections;
using System.Collections.Generic;

namespace Syncfusion.DataSource
{
    public class DataSource
    {
        private readonly List<object> _displayItems = new List<object>();

        public IEnumerable Source { get; private set; }

        /// <summary>The items as shown, in order.</summary>
        public IList<object> DisplayItems => _displayItems;

        /// <summary>Takes the items anew from the source.</summary>
        public void Refresh(IEnumerable source)
        {
            Source = source;
            _displayItems.Clear();
            if (source == null) return;
            foreach (var item in source) _displayItems.Add(item);
        }
    }
}
