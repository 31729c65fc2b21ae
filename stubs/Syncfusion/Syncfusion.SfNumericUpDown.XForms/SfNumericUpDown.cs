// Stand-in for Syncfusion.SfNumericUpDown.XForms.SfNumericUpDown (Syncfusion.SfNumericUpDown.XForms,
// not served here): a value between Minimum and Maximum, shown in an Entry with "-" and "+" buttons
// (real child views) that step it by StepValue.
using System;
using System.Globalization;
using Xamarin.Forms;

namespace Syncfusion.SfNumericUpDown.XForms
{
    public class SfNumericUpDown : ContentView
    {
        private readonly Entry _entry = new Entry { Keyboard = Keyboard.Numeric };

        public static readonly BindableProperty ValueProperty =
            BindableProperty.Create(nameof(Value), typeof(double), typeof(SfNumericUpDown), 0d, BindingMode.TwoWay,
                coerceValue: (b, v) => ((SfNumericUpDown)b).Clamp((double)v),
                propertyChanged: (b, o, n) => ((SfNumericUpDown)b).OnValueChanged((double)n));
        public static readonly BindableProperty MinimumProperty =
            BindableProperty.Create(nameof(Minimum), typeof(double), typeof(SfNumericUpDown), double.MinValue);
        public static readonly BindableProperty MaximumProperty =
            BindableProperty.Create(nameof(Maximum), typeof(double), typeof(SfNumericUpDown), double.MaxValue);
        public static readonly BindableProperty StepValueProperty =
            BindableProperty.Create(nameof(StepValue), typeof(double), typeof(SfNumericUpDown), 1d);

        public event EventHandler<ValueEventArgs> ValueChanged;

        public SfNumericUpDown()
        {
            var down = new Button { Text = "-" };
            down.Clicked += (s, e) => Value -= StepValue;
            var up = new Button { Text = "+" };
            up.Clicked += (s, e) => Value += StepValue;
            _entry.Text = Value.ToString(CultureInfo.CurrentCulture);
            _entry.Completed += (s, e) =>
            {
                if (double.TryParse(_entry.Text, NumberStyles.Any, CultureInfo.CurrentCulture, out var typed)) Value = typed;
                else _entry.Text = Value.ToString(CultureInfo.CurrentCulture);
            };
            Content = new StackLayout { Orientation = StackOrientation.Horizontal, Children = { down, _entry, up } };
        }

        public double Value { get => (double)GetValue(ValueProperty); set => SetValue(ValueProperty, value); }
        public double Minimum { get => (double)GetValue(MinimumProperty); set => SetValue(MinimumProperty, value); }
        public double Maximum { get => (double)GetValue(MaximumProperty); set => SetValue(MaximumProperty, value); }
        public double StepValue { get => (double)GetValue(StepValueProperty); set => SetValue(StepValueProperty, value); }

        private double Clamp(double value) => Math.Max(Minimum, Math.Min(Maximum, value));

        private void OnValueChanged(double value)
        {
            _entry.Text = value.ToString(CultureInfo.CurrentCulture);
            ValueChanged?.Invoke(this, new ValueEventArgs(value));
        }
    }
}
