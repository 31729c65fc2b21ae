// Stand-in for Syncfusion.XForms.Buttons.SfSegmentedControl (Syncfusion.Buttons.XForms, not served
// here): one button per item of ItemsSource (its ItemTemplate's content, else the DisplayMemberPath
// text), in a row; a click selects that segment and raises SelectionChanged.
using System;
using System.Collections;
using System.Collections.Specialized;
using Xamarin.Forms;

namespace Syncfusion.XForms.Buttons
{
    /// <summary>
    /// SelectionIndicatorSettings is stored but never read, so nothing marks the selected segment.
    /// Syncfusion's SfSegmentedControl draws that indicator at the set position and color.
    /// </summary>
    public class SfSegmentedControl : ContentView
    {
        private readonly StackLayout _row = new StackLayout { Orientation = StackOrientation.Horizontal };

        public static readonly BindableProperty ItemsSourceProperty =
            BindableProperty.Create(nameof(ItemsSource), typeof(IEnumerable), typeof(SfSegmentedControl), null,
                propertyChanged: (b, o, n) => ((SfSegmentedControl)b).OnItemsSourceChanged((IEnumerable)o, (IEnumerable)n));
        public static readonly BindableProperty SelectedIndexProperty =
            BindableProperty.Create(nameof(SelectedIndex), typeof(int), typeof(SfSegmentedControl), -1, BindingMode.TwoWay,
                propertyChanged: (b, o, n) => ((SfSegmentedControl)b).OnSelectedIndexChanged((int)o, (int)n));
        public static readonly BindableProperty DisplayMemberPathProperty =
            BindableProperty.Create(nameof(DisplayMemberPath), typeof(string), typeof(SfSegmentedControl), null,
                propertyChanged: (b, o, n) => ((SfSegmentedControl)b).Realize());
        public static readonly BindableProperty ItemTemplateProperty =
            BindableProperty.Create(nameof(ItemTemplate), typeof(DataTemplate), typeof(SfSegmentedControl), null,
                propertyChanged: (b, o, n) => ((SfSegmentedControl)b).Realize());

        public event EventHandler<SelectionChangedEventArgs> SelectionChanged;

        public SfSegmentedControl()
        {
            Content = _row;
        }

        public IEnumerable ItemsSource { get => (IEnumerable)GetValue(ItemsSourceProperty); set => SetValue(ItemsSourceProperty, value); }
        public int SelectedIndex { get => (int)GetValue(SelectedIndexProperty); set => SetValue(SelectedIndexProperty, value); }
        public string DisplayMemberPath { get => (string)GetValue(DisplayMemberPathProperty); set => SetValue(DisplayMemberPathProperty, value); }
        public DataTemplate ItemTemplate { get => (DataTemplate)GetValue(ItemTemplateProperty); set => SetValue(ItemTemplateProperty, value); }
        public SelectionIndicatorSettings SelectionIndicatorSettings { get; set; } = new SelectionIndicatorSettings();

        private void OnItemsSourceChanged(IEnumerable oldItems, IEnumerable newItems)
        {
            if (oldItems is INotifyCollectionChanged oldNotify) oldNotify.CollectionChanged -= OnCollectionChanged;
            if (newItems is INotifyCollectionChanged newNotify) newNotify.CollectionChanged += OnCollectionChanged;
            Realize();
        }

        private void OnCollectionChanged(object sender, NotifyCollectionChangedEventArgs e) => Realize();

        private void OnSelectedIndexChanged(int oldIndex, int newIndex)
        {
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(oldIndex, newIndex));
        }

        private void Realize()
        {
            _row.Children.Clear();
            if (ItemsSource == null) return;
            var index = 0;
            foreach (var item in ItemsSource)
            {
                var segment = new SfButton { BindingContext = item };
                if (ItemTemplate != null && ItemTemplate.CreateContent() is View view)
                {
                    segment.Content = view;
                }
                else if (!string.IsNullOrEmpty(DisplayMemberPath))
                {
                    segment.SetBinding(SfButton.TextProperty, DisplayMemberPath);
                }
                else
                {
                    segment.Text = item?.ToString();
                }
                var segmentIndex = index++;
                segment.Clicked += (s, e) => SelectedIndex = segmentIndex;
                _row.Children.Add(segment);
            }
        }
    }
}
