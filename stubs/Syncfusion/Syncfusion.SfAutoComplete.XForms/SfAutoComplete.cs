// Stand-in for Syncfusion.SfAutoComplete.XForms.SfAutoComplete (Syncfusion.SfAutoComplete.XForms, not
// served here): an Entry for the text and, below it, the suggestions that fit the typed text as real
// child views (the ItemTemplate's content, else a label of the display text, with the item as
// BindingContext). A tap on a suggestion makes it the SelectedItem and the text, and raises
// SelectionChanged.
using System;
using System.Collections;
using System.Collections.Generic;
using Xamarin.Forms;

namespace Syncfusion.SfAutoComplete.XForms
{
    /// <summary>
    /// Lists matching suggestions inline below the Entry rather than in a drop-down. BorderColor,
    /// ClearButtonColor and AutoCompleteMode are stored without being used, so Append and
    /// SuggestAppend never complete the typed text. Syncfusion's SfAutoComplete opens a drop-down,
    /// draws its border and clear button, and in those modes appends the rest of the first match.
    /// </summary>
    public class SfAutoComplete : ContentView
    {
        private readonly Entry _entry = new Entry();
        private readonly StackLayout _suggestions = new StackLayout { Spacing = 0 };
        private bool _settingText;

        public static readonly BindableProperty DataSourceProperty =
            BindableProperty.Create(nameof(DataSource), typeof(IEnumerable), typeof(SfAutoComplete), null);
        public static readonly BindableProperty ItemsSourceProperty =
            BindableProperty.Create(nameof(ItemsSource), typeof(IEnumerable), typeof(SfAutoComplete), null);
        public static readonly BindableProperty TextProperty =
            BindableProperty.Create(nameof(Text), typeof(string), typeof(SfAutoComplete), null, BindingMode.TwoWay,
                propertyChanged: (b, o, n) => ((SfAutoComplete)b).OnTextChanged((string)n));
        public static readonly BindableProperty SelectedItemProperty =
            BindableProperty.Create(nameof(SelectedItem), typeof(object), typeof(SfAutoComplete), null, BindingMode.TwoWay);
        public static readonly BindableProperty DisplayMemberPathProperty =
            BindableProperty.Create(nameof(DisplayMemberPath), typeof(string), typeof(SfAutoComplete), null);
        public static readonly BindableProperty ItemTemplateProperty =
            BindableProperty.Create(nameof(ItemTemplate), typeof(DataTemplate), typeof(SfAutoComplete), null);
        public static readonly BindableProperty WatermarkProperty =
            BindableProperty.Create(nameof(Watermark), typeof(string), typeof(SfAutoComplete), null,
                propertyChanged: (b, o, n) => ((SfAutoComplete)b)._entry.Placeholder = (string)n);
        public static readonly BindableProperty TextColorProperty =
            BindableProperty.Create(nameof(TextColor), typeof(Color), typeof(SfAutoComplete), Color.Default,
                propertyChanged: (b, o, n) => ((SfAutoComplete)b)._entry.TextColor = (Color)n);
        public static readonly BindableProperty FontFamilyProperty =
            BindableProperty.Create(nameof(FontFamily), typeof(string), typeof(SfAutoComplete), null,
                propertyChanged: (b, o, n) => ((SfAutoComplete)b)._entry.FontFamily = (string)n);
        public static readonly BindableProperty BorderColorProperty =
            BindableProperty.Create(nameof(BorderColor), typeof(Color), typeof(SfAutoComplete), Color.Default);
        public static readonly BindableProperty ClearButtonColorProperty =
            BindableProperty.Create(nameof(ClearButtonColor), typeof(Color), typeof(SfAutoComplete), Color.Default);
        public static readonly BindableProperty MaximumSuggestionProperty =
            BindableProperty.Create(nameof(MaximumSuggestion), typeof(int), typeof(SfAutoComplete), -1);
        public static readonly BindableProperty SuggestionModeProperty =
            BindableProperty.Create(nameof(SuggestionMode), typeof(SuggestionMode), typeof(SfAutoComplete), SuggestionMode.StartsWith);
        public static readonly BindableProperty AutoCompleteModeProperty =
            BindableProperty.Create(nameof(AutoCompleteMode), typeof(AutoCompleteMode), typeof(SfAutoComplete), AutoCompleteMode.Suggest);

        public event EventHandler<SelectionChangedEventArgs> SelectionChanged;

        public SfAutoComplete()
        {
            _entry.TextChanged += (s, e) => { if (!_settingText) Text = e.NewTextValue; };
            Content = new StackLayout { Spacing = 0, Children = { _entry, _suggestions } };
        }

        public IEnumerable DataSource { get => (IEnumerable)GetValue(DataSourceProperty); set => SetValue(DataSourceProperty, value); }
        public IEnumerable ItemsSource { get => (IEnumerable)GetValue(ItemsSourceProperty); set => SetValue(ItemsSourceProperty, value); }
        public string Text { get => (string)GetValue(TextProperty); set => SetValue(TextProperty, value); }
        public object SelectedItem { get => GetValue(SelectedItemProperty); set => SetValue(SelectedItemProperty, value); }
        public string DisplayMemberPath { get => (string)GetValue(DisplayMemberPathProperty); set => SetValue(DisplayMemberPathProperty, value); }
        public DataTemplate ItemTemplate { get => (DataTemplate)GetValue(ItemTemplateProperty); set => SetValue(ItemTemplateProperty, value); }
        public string Watermark { get => (string)GetValue(WatermarkProperty); set => SetValue(WatermarkProperty, value); }
        public Color TextColor { get => (Color)GetValue(TextColorProperty); set => SetValue(TextColorProperty, value); }
        public string FontFamily { get => (string)GetValue(FontFamilyProperty); set => SetValue(FontFamilyProperty, value); }
        public Color BorderColor { get => (Color)GetValue(BorderColorProperty); set => SetValue(BorderColorProperty, value); }
        public Color ClearButtonColor { get => (Color)GetValue(ClearButtonColorProperty); set => SetValue(ClearButtonColorProperty, value); }
        public int MaximumSuggestion { get => (int)GetValue(MaximumSuggestionProperty); set => SetValue(MaximumSuggestionProperty, value); }
        public SuggestionMode SuggestionMode { get => (SuggestionMode)GetValue(SuggestionModeProperty); set => SetValue(SuggestionModeProperty, value); }
        public AutoCompleteMode AutoCompleteMode { get => (AutoCompleteMode)GetValue(AutoCompleteModeProperty); set => SetValue(AutoCompleteModeProperty, value); }

        private IEnumerable Source => DataSource ?? ItemsSource;

        private void OnTextChanged(string text)
        {
            if (_entry.Text != text)
            {
                _settingText = true;
                _entry.Text = text;
                _settingText = false;
            }
            ShowSuggestions(text);
        }

        private void ShowSuggestions(string text)
        {
            _suggestions.Children.Clear();
            if (string.IsNullOrEmpty(text) || Source == null || (SelectedItem != null && DisplayText(SelectedItem) == text)) return;
            var shown = 0;
            foreach (var item in Source)
            {
                var display = DisplayText(item) ?? "";
                // Every SuggestionMode other than Contains acts here as a case-insensitive
                // StartsWith.
                var fits = SuggestionMode == SuggestionMode.Contains
                    ? display.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0
                    : display.StartsWith(text, StringComparison.OrdinalIgnoreCase);
                if (!fits) continue;
                if (MaximumSuggestion > 0 && shown >= MaximumSuggestion) break;
                _suggestions.Children.Add(CreateSuggestionView(item, display));
                shown++;
            }
        }

        private View CreateSuggestionView(object item, string display)
        {
            var view = ItemTemplate?.CreateContent() as View ?? new Label { Text = display };
            view.BindingContext = item;
            var tap = new TapGestureRecognizer();
            tap.Tapped += (s, e) => Select(item);
            view.GestureRecognizers.Add(tap);
            return view;
        }

        private void Select(object item)
        {
            var removed = SelectedItem;
            SelectedItem = item;
            Text = DisplayText(item);
            _suggestions.Children.Clear();
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(item, removed));
        }

        private string DisplayText(object item)
        {
            if (item == null) return null;
            if (string.IsNullOrEmpty(DisplayMemberPath)) return item.ToString();
            return item.GetType().GetProperty(DisplayMemberPath)?.GetValue(item)?.ToString();
        }
    }
}
