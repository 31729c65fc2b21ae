// Stand-in for Syncfusion.SfNumericTextBox.XForms.SfNumericTextBox (Syncfusion.SfNumericTextBox.XForms,
// not served here): an Entry, a real child view, that shows Value in FormatString and takes a typed
// number back into Value.
using System;
using System.Globalization;
using Xamarin.Forms;

namespace Syncfusion.SfNumericTextBox.XForms
{
    public class SfNumericTextBox : ContentView
    {
        private readonly Entry _entry = new Entry { Keyboard = Keyboard.Numeric };
        private bool _updating;

        public static readonly BindableProperty ValueProperty =
            BindableProperty.Create(nameof(Value), typeof(object), typeof(SfNumericTextBox), null, BindingMode.TwoWay,
                propertyChanged: (b, o, n) => ((SfNumericTextBox)b).OnValueChanged(o, n));
        public static readonly BindableProperty FormatStringProperty =
            BindableProperty.Create(nameof(FormatString), typeof(string), typeof(SfNumericTextBox), null,
                propertyChanged: (b, o, n) => ((SfNumericTextBox)b).ShowValue());
        public static readonly BindableProperty TextColorProperty =
            BindableProperty.Create(nameof(TextColor), typeof(Color), typeof(SfNumericTextBox), Color.Default,
                propertyChanged: (b, o, n) => ((SfNumericTextBox)b)._entry.TextColor = (Color)n);
        public static readonly BindableProperty WatermarkProperty =
            BindableProperty.Create(nameof(Watermark), typeof(string), typeof(SfNumericTextBox), null,
                propertyChanged: (b, o, n) => ((SfNumericTextBox)b)._entry.Placeholder = (string)n);

        public event EventHandler<ValueEventArgs> ValueChanged;

        public SfNumericTextBox()
        {
            _entry.TextChanged += OnTextChanged;
            Content = _entry;
        }

        public object Value { get => GetValue(ValueProperty); set => SetValue(ValueProperty, value); }
        public string FormatString { get => (string)GetValue(FormatStringProperty); set => SetValue(FormatStringProperty, value); }
        public Color TextColor { get => (Color)GetValue(TextColorProperty); set => SetValue(TextColorProperty, value); }
        public Color FontColor { get => TextColor; set => TextColor = value; }
        public string Watermark { get => (string)GetValue(WatermarkProperty); set => SetValue(WatermarkProperty, value); }
        [Xamarin.Forms.TypeConverter(typeof(FontSizeConverter))]
        public double FontSize { get => _entry.FontSize; set => _entry.FontSize = value; }
        public bool AllowNull { get; set; }
        /// <summary>
        /// MaximumNumberDecimalDigits, Minimum, StepValue, DefaultValue, Format and the spin-button
        /// settings are stored but never read in this stub, so typed numbers are not clamped or
        /// rounded and no spin buttons appear, unlike the Syncfusion control.
        /// </summary>
        public int MaximumNumberDecimalDigits { get; set; } = 2;
        public double Minimum { get; set; } = double.MinValue;
        public double StepValue { get; set; } = 1;
        public object DefaultValue { get; set; }
        public string Format { get; set; }
        public bool ShowSpinButtons { get; set; }
        public bool HasUnicodeSpinButton { get; set; }
        public SpinButtonsPlacement SpinButtonsPlacement { get; set; }
        [Xamarin.Forms.TypeConverter(typeof(CultureInfoTypeConverter))]
        public CultureInfo Culture { get; set; } = CultureInfo.CurrentCulture;

        private void OnValueChanged(object oldValue, object newValue)
        {
            ShowValue();
            ValueChanged?.Invoke(this, new ValueEventArgs(newValue));
        }

        private void ShowValue()
        {
            if (_updating) return;
            _updating = true;
            var value = Value;
            if (value == null) _entry.Text = null;
            else if (value is IFormattable formattable && !string.IsNullOrEmpty(FormatString)) _entry.Text = formattable.ToString(FormatString, Culture);
            else _entry.Text = Convert.ToString(value, Culture);
            _updating = false;
        }

        private void OnTextChanged(object sender, TextChangedEventArgs e)
        {
            if (_updating) return;
            _updating = true;
            var text = e.NewTextValue;
            if (string.IsNullOrWhiteSpace(text)) Value = AllowNull ? null : (object)0d;
            else if (double.TryParse(text, NumberStyles.Any, Culture, out var number)) Value = number;
            _updating = false;
        }
    }
}
