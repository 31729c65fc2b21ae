// Stand-in for Syncfusion.ListView.XForms.SfListView (Syncfusion.SfListView.XForms, not served here):
// realizes each item of ItemsSource as a real child view (the ItemTemplate's content with the item
// as its BindingContext), laid out by LayoutManager (GridLayout: SpanCount columns; else one line).
// A tap on an item view selects it as the selection mode says and raises ItemTapped,
// SelectionChanged and TapCommand.
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Windows.Input;
using Xamarin.Forms;

namespace Syncfusion.ListView.XForms
{
    /// <summary>
    /// In this stub every item of ItemsSource gets its own new view, and any change to the source,
    /// template, layout or orientation rebuilds them all; the Syncfusion SfListView virtualizes and
    /// reuses item views instead.
    /// </summary>
    public class SfListView : ContentView
    {
        private readonly Grid _itemsGrid = new Grid { RowSpacing = 0, ColumnSpacing = 0 };
        private readonly ScrollView _scroll = new ScrollView();

        public static readonly BindableProperty ItemsSourceProperty =
            BindableProperty.Create(nameof(ItemsSource), typeof(IEnumerable), typeof(SfListView), null,
                propertyChanged: (b, o, n) => ((SfListView)b).OnItemsSourceChanged((IEnumerable)o, (IEnumerable)n));
        public static readonly BindableProperty ItemTemplateProperty =
            BindableProperty.Create(nameof(ItemTemplate), typeof(DataTemplate), typeof(SfListView), null,
                propertyChanged: (b, o, n) => ((SfListView)b).Realize());
        public static readonly BindableProperty SelectedItemProperty =
            BindableProperty.Create(nameof(SelectedItem), typeof(object), typeof(SfListView), null, BindingMode.TwoWay);
        public static readonly BindableProperty SelectionModeProperty =
            BindableProperty.Create(nameof(SelectionMode), typeof(SelectionMode), typeof(SfListView), SelectionMode.Single);
        public static readonly BindableProperty LayoutManagerProperty =
            BindableProperty.Create(nameof(LayoutManager), typeof(LayoutBase), typeof(SfListView), null,
                propertyChanged: (b, o, n) => ((SfListView)b).OnLayoutManagerChanged((LayoutBase)o, (LayoutBase)n));
        public static readonly BindableProperty ItemSizeProperty =
            BindableProperty.Create(nameof(ItemSize), typeof(double), typeof(SfListView), -1d);
        public static readonly BindableProperty OrientationProperty =
            BindableProperty.Create(nameof(Orientation), typeof(Orientation), typeof(SfListView), Orientation.Vertical,
                propertyChanged: (b, o, n) => ((SfListView)b).Realize());
        /// <summary>
        /// AutoFitMode, SelectionBackgroundColor, IsScrollBarVisible and IsScrollingEnabled are
        /// stored but never read in this stub: rows are not auto-sized, selected items are not
        /// coloured, the scroll bar stays as the ScrollView shows it, and scrolling cannot be
        /// turned off, unlike the Syncfusion control, which applies each of these.
        /// </summary>
        public static readonly BindableProperty AutoFitModeProperty =
            BindableProperty.Create(nameof(AutoFitMode), typeof(AutoFitMode), typeof(SfListView), AutoFitMode.None);
        public static readonly BindableProperty SelectionBackgroundColorProperty =
            BindableProperty.Create(nameof(SelectionBackgroundColor), typeof(Color), typeof(SfListView), Color.Default);
        public static readonly BindableProperty IsScrollBarVisibleProperty =
            BindableProperty.Create(nameof(IsScrollBarVisible), typeof(bool), typeof(SfListView), true);
        public static readonly BindableProperty IsScrollingEnabledProperty =
            BindableProperty.Create(nameof(IsScrollingEnabled), typeof(bool), typeof(SfListView), true);
        public static readonly BindableProperty TapCommandProperty =
            BindableProperty.Create(nameof(TapCommand), typeof(ICommand), typeof(SfListView), null);

        public event EventHandler<ItemTappedEventArgs> ItemTapped;
        public event EventHandler<ItemSelectionChangedEventArgs> SelectionChanged;

        public SfListView()
        {
            _scroll.Content = _itemsGrid;
            Content = _scroll;
            // Items stand in one line unless a layout is given.
            LayoutManager = new LinearLayout();
        }

        public IEnumerable ItemsSource { get => (IEnumerable)GetValue(ItemsSourceProperty); set => SetValue(ItemsSourceProperty, value); }
        public DataTemplate ItemTemplate { get => (DataTemplate)GetValue(ItemTemplateProperty); set => SetValue(ItemTemplateProperty, value); }
        public object SelectedItem { get => GetValue(SelectedItemProperty); set => SetValue(SelectedItemProperty, value); }
        public SelectionMode SelectionMode { get => (SelectionMode)GetValue(SelectionModeProperty); set => SetValue(SelectionModeProperty, value); }
        public LayoutBase LayoutManager { get => (LayoutBase)GetValue(LayoutManagerProperty); set => SetValue(LayoutManagerProperty, value); }
        public double ItemSize { get => (double)GetValue(ItemSizeProperty); set => SetValue(ItemSizeProperty, value); }
        public Orientation Orientation { get => (Orientation)GetValue(OrientationProperty); set => SetValue(OrientationProperty, value); }
        public AutoFitMode AutoFitMode { get => (AutoFitMode)GetValue(AutoFitModeProperty); set => SetValue(AutoFitModeProperty, value); }
        public Color SelectionBackgroundColor { get => (Color)GetValue(SelectionBackgroundColorProperty); set => SetValue(SelectionBackgroundColorProperty, value); }
        public bool IsScrollBarVisible { get => (bool)GetValue(IsScrollBarVisibleProperty); set => SetValue(IsScrollBarVisibleProperty, value); }
        public bool IsScrollingEnabled { get => (bool)GetValue(IsScrollingEnabledProperty); set => SetValue(IsScrollingEnabledProperty, value); }
        public ICommand TapCommand { get => (ICommand)GetValue(TapCommandProperty); set => SetValue(TapCommandProperty, value); }

        public ObservableCollection<object> SelectedItems { get; } = new ObservableCollection<object>();

        public Syncfusion.DataSource.DataSource DataSource { get; } = new Syncfusion.DataSource.DataSource();

        protected override void OnBindingContextChanged()
        {
            base.OnBindingContextChanged();
            if (LayoutManager != null) SetInheritedBindingContext(LayoutManager, BindingContext);
        }

        private void OnLayoutManagerChanged(LayoutBase oldLayout, LayoutBase newLayout)
        {
            if (oldLayout != null) oldLayout.LayoutChanged -= OnLayoutChanged;
            if (newLayout != null)
            {
                newLayout.LayoutChanged += OnLayoutChanged;
                SetInheritedBindingContext(newLayout, BindingContext);
            }
            Realize();
        }

        private void OnLayoutChanged(object sender, EventArgs e) => Realize();

        private void OnItemsSourceChanged(IEnumerable oldItems, IEnumerable newItems)
        {
            if (oldItems is INotifyCollectionChanged oldNotify) oldNotify.CollectionChanged -= OnCollectionChanged;
            if (newItems is INotifyCollectionChanged newNotify) newNotify.CollectionChanged += OnCollectionChanged;
            Realize();
        }

        private void OnCollectionChanged(object sender, NotifyCollectionChangedEventArgs e) => Realize();

        private void Realize()
        {
            DataSource.Refresh(ItemsSource);
            _itemsGrid.Children.Clear();
            _itemsGrid.RowDefinitions.Clear();
            _itemsGrid.ColumnDefinitions.Clear();
            var span = Math.Max(1, (LayoutManager as GridLayout)?.SpanCount ?? 1);
            var horizontal = Orientation == Orientation.Horizontal;
            _scroll.Orientation = horizontal ? ScrollOrientation.Horizontal : ScrollOrientation.Vertical;
            var index = 0;
            foreach (var item in DataSource.DisplayItems)
            {
                var view = CreateItemView(item);
                var line = index / span;
                var place = index % span;
                Grid.SetRow(view, horizontal ? place : line);
                Grid.SetColumn(view, horizontal ? line : place);
                _itemsGrid.Children.Add(view);
                index++;
            }
        }

        private View CreateItemView(object item)
        {
            var template = ItemTemplate;
            if (template is DataTemplateSelector selector) template = selector.SelectTemplate(item, this);
            var content = template?.CreateContent();
            var view = content as View ?? (content as ViewCell)?.View ?? new Label { Text = item?.ToString() };
            view.BindingContext = item;
            if (ItemSize > 0)
            {
                if (Orientation == Orientation.Horizontal) view.WidthRequest = ItemSize; else view.HeightRequest = ItemSize;
            }
            var tap = new TapGestureRecognizer();
            tap.Tapped += (s, e) => OnItemTapped(item);
            view.GestureRecognizers.Add(tap);
            return view;
        }

        /// <summary>What a tap on an item's view does: selects it as SelectionMode says and tells the listeners.</summary>
        private void OnItemTapped(object item)
        {
            var index = DataSource.DisplayItems.IndexOf(item);
            var tapped = new ItemTappedEventArgs(item, index);
            ItemTapped?.Invoke(this, tapped);
            if (tapped.Handled) return;

            var added = new ObservableCollection<object>();
            var removed = new ObservableCollection<object>();
            switch (SelectionMode)
            {
                case SelectionMode.Single:
                case SelectionMode.SingleDeselect:
                    if (SelectionMode == SelectionMode.SingleDeselect && Equals(SelectedItem, item))
                    {
                        removed.Add(item);
                        SelectedItems.Clear();
                        SelectedItem = null;
                    }
                    else
                    {
                        foreach (var old in SelectedItems) removed.Add(old);
                        SelectedItems.Clear();
                        SelectedItems.Add(item);
                        added.Add(item);
                        SelectedItem = item;
                    }
                    break;
                case SelectionMode.Multiple:
                    if (SelectedItems.Contains(item))
                    {
                        SelectedItems.Remove(item);
                        removed.Add(item);
                    }
                    else
                    {
                        SelectedItems.Add(item);
                        added.Add(item);
                    }
                    SelectedItem = item;
                    break;
            }
            if (added.Count > 0 || removed.Count > 0)
                SelectionChanged?.Invoke(this, new ItemSelectionChangedEventArgs(added, removed));

            var command = TapCommand;
            if (command != null && command.CanExecute(item)) command.Execute(item);
        }
    }
}
