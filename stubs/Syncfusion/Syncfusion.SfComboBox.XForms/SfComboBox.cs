// Stand-in for Syncfusion.XForms.ComboBox.SfComboBox (Syncfusion.SfComboBox.XForms, not served here):
// a button that shows the selected item's text and opens the drop-down: every item of DataSource as
// a real child view (the ItemTemplate's content, else a label of the display text, with the item as
// BindingContext). A tap on an item selects it (SelectedItem, SelectedIndex, SelectedValue by
// SelectedValuePath), closes the drop-down and raises SelectionChanged.
using System;
using System.Collections;
using Xamarin.Forms;

namespace Syncfusion.XForms.ComboBox
{
    /// <summary>
    /// In this stub the control is a button above a list that builds a view for every item, with no
    /// typed text and no pop-up.
    /// </summary>
    public class SfComboBox : ContentView
    {
        private readonly Button _header = new Button();
        private readonly StackLayout _dropDown = new StackLayout { Spacing = 0, IsVisible = false };
        private bool _selecting;

        public static readonly BindableProperty DataSourceProperty =
            BindableProperty.Create(nameof(DataSource), typeof(IEnumerable), typeof(SfComboBox), null,
                propertyChanged: (b, o, n) => ((SfComboBox)b).Realize());
        public static readonly BindableProperty DisplayMemberPathProperty =
            BindableProperty.Create(nameof(DisplayMemberPath), typeof(string), typeof(SfComboBox), null,
                propertyChanged: (b, o, n) => ((SfComboBox)b).Realize());
        public static readonly BindableProperty SelectedValuePathProperty =
            BindableProperty.Create(nameof(SelectedValuePath), typeof(string), typeof(SfComboBox), null);
        public static readonly BindableProperty ItemTemplateProperty =
            BindableProperty.Create(nameof(ItemTemplate), typeof(DataTemplate), typeof(SfComboBox), null,
                propertyChanged: (b, o, n) => ((SfComboBox)b).Realize());
        public static readonly BindableProperty SelectedItemProperty =
            BindableProperty.Create(nameof(SelectedItem), typeof(object), typeof(SfComboBox), null, BindingMode.TwoWay,
                propertyChanged: (b, o, n) => ((SfComboBox)b).OnSelectedItemChanged(o, n));
        public static readonly BindableProperty SelectedValueProperty =
            BindableProperty.Create(nameof(SelectedValue), typeof(object), typeof(SfComboBox), null, BindingMode.TwoWay,
                propertyChanged: (b, o, n) => ((SfComboBox)b).OnSelectedValueChanged(n));
        public static readonly BindableProperty SelectedIndexProperty =
            BindableProperty.Create(nameof(SelectedIndex), typeof(int), typeof(SfComboBox), -1, BindingMode.TwoWay);
        /// <summary>
        /// IsEditableMode, ItemPadding, ShowBorder, ShowClearButton and ShowDropDownFooterView are
        /// stored but never read in this stub, so there is no text entry, border, clear button or
        /// footer, unlike the Syncfusion control, which shows these when they are set.
        /// </summary>
        public static readonly BindableProperty IsEditableModeProperty =
            BindableProperty.Create(nameof(IsEditableMode), typeof(bool), typeof(SfComboBox), false);
        public static readonly BindableProperty ItemPaddingProperty =
            BindableProperty.Create(nameof(ItemPadding), typeof(Thickness), typeof(SfComboBox), default(Thickness));
        public static readonly BindableProperty ShowBorderProperty =
            BindableProperty.Create(nameof(ShowBorder), typeof(bool), typeof(SfComboBox), true);
        public static readonly BindableProperty ShowClearButtonProperty =
            BindableProperty.Create(nameof(ShowClearButton), typeof(bool), typeof(SfComboBox), true);
        public static readonly BindableProperty ShowDropDownFooterViewProperty =
            BindableProperty.Create(nameof(ShowDropDownFooterView), typeof(bool), typeof(SfComboBox), false);
        public static readonly BindableProperty WatermarkProperty =
            BindableProperty.Create(nameof(Watermark), typeof(string), typeof(SfComboBox), null,
                propertyChanged: (b, o, n) => ((SfComboBox)b).ShowSelection());
        public static readonly BindableProperty TextColorProperty =
            BindableProperty.Create(nameof(TextColor), typeof(Color), typeof(SfComboBox), Color.Default,
                propertyChanged: (b, o, n) => ((SfComboBox)b)._header.TextColor = (Color)n);

        public event EventHandler<SelectionChangedEventArgs> SelectionChanged;

        public SfComboBox()
        {
            _header.Clicked += (s, e) => IsDropDownOpen = !IsDropDownOpen;
            Content = new StackLayout { Spacing = 0, Children = { _header, _dropDown } };
            ShowSelection();
        }

        public IEnumerable DataSource { get => (IEnumerable)GetValue(DataSourceProperty); set => SetValue(DataSourceProperty, value); }
        public string DisplayMemberPath { get => (string)GetValue(DisplayMemberPathProperty); set => SetValue(DisplayMemberPathProperty, value); }
        public string SelectedValuePath { get => (string)GetValue(SelectedValuePathProperty); set => SetValue(SelectedValuePathProperty, value); }
        public DataTemplate ItemTemplate { get => (DataTemplate)GetValue(ItemTemplateProperty); set => SetValue(ItemTemplateProperty, value); }
        public object SelectedItem { get => GetValue(SelectedItemProperty); set => SetValue(SelectedItemProperty, value); }
        public object SelectedValue { get => GetValue(SelectedValueProperty); set => SetValue(SelectedValueProperty, value); }
        public int SelectedIndex { get => (int)GetValue(SelectedIndexProperty); set => SetValue(SelectedIndexProperty, value); }
        public bool IsEditableMode { get => (bool)GetValue(IsEditableModeProperty); set => SetValue(IsEditableModeProperty, value); }
        public Thickness ItemPadding { get => (Thickness)GetValue(ItemPaddingProperty); set => SetValue(ItemPaddingProperty, value); }
        public bool ShowBorder { get => (bool)GetValue(ShowBorderProperty); set => SetValue(ShowBorderProperty, value); }
        public bool ShowClearButton { get => (bool)GetValue(ShowClearButtonProperty); set => SetValue(ShowClearButtonProperty, value); }
        public bool ShowDropDownFooterView { get => (bool)GetValue(ShowDropDownFooterViewProperty); set => SetValue(ShowDropDownFooterViewProperty, value); }
        public string Watermark { get => (string)GetValue(WatermarkProperty); set => SetValue(WatermarkProperty, value); }
        public Color TextColor { get => (Color)GetValue(TextColorProperty); set => SetValue(TextColorProperty, value); }

        public bool IsDropDownOpen
        {
            get => _dropDown.IsVisible;
            set => _dropDown.IsVisible = value;
        }

        private void Realize()
        {
            _dropDown.Children.Clear();
            if (DataSource != null)
            {
                var index = 0;
                foreach (var item in DataSource)
                {
                    var view = ItemTemplate?.CreateContent() as View ?? new Label { Text = MemberText(item, DisplayMemberPath) };
                    view.BindingContext = item;
                    var itemIndex = index++;
                    var tap = new TapGestureRecognizer();
                    tap.Tapped += (s, e) => Select(item, itemIndex);
                    view.GestureRecognizers.Add(tap);
                    _dropDown.Children.Add(view);
                }
            }
            if (SelectedItem == null && SelectedValue != null) OnSelectedValueChanged(SelectedValue);
            ShowSelection();
        }

        private void Select(object item, int index)
        {
            SelectedItem = item;
            SelectedIndex = index;
            IsDropDownOpen = false;
        }

        private void OnSelectedItemChanged(object oldItem, object newItem)
        {
            _selecting = true;
            if (!string.IsNullOrEmpty(SelectedValuePath) && newItem != null) SelectedValue = MemberValue(newItem, SelectedValuePath);
            _selecting = false;
            ShowSelection();
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(newItem, oldItem));
        }

        private void OnSelectedValueChanged(object value)
        {
            if (_selecting || DataSource == null || string.IsNullOrEmpty(SelectedValuePath)) return;
            var index = 0;
            foreach (var item in DataSource)
            {
                if (Equals(MemberValue(item, SelectedValuePath), value))
                {
                    _selecting = true;
                    SelectedItem = item;
                    SelectedIndex = index;
                    _selecting = false;
                    return;
                }
                index++;
            }
        }

        private void ShowSelection()
        {
            _header.Text = SelectedItem != null ? MemberText(SelectedItem, DisplayMemberPath) : (Watermark ?? "");
        }

        private static object MemberValue(object item, string path)
        {
            if (item == null || string.IsNullOrEmpty(path)) return item;
            return item.GetType().GetProperty(path)?.GetValue(item);
        }

        private static string MemberText(object item, string path) => MemberValue(item, path)?.ToString();
    }
}
