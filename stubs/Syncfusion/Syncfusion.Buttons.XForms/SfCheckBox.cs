// Stand-in for Syncfusion.XForms.Buttons.SfCheckBox (Syncfusion.Buttons.XForms, not served here):
// a button whose click toggles IsChecked; its text label shows a mark while checked.
using System;
using Xamarin.Forms;

namespace Syncfusion.XForms.Buttons
{
    /// <summary>
    /// A click only flips IsChecked between true and false. IsThreeState is stored but never used
    /// here, unlike Syncfusion's SfCheckBox, which then also cycles through an indeterminate state.
    /// </summary>
    public class SfCheckBox : SfButton
    {
        public static readonly BindableProperty IsCheckedProperty =
            BindableProperty.Create(nameof(IsChecked), typeof(bool), typeof(SfCheckBox), false, BindingMode.TwoWay,
                propertyChanged: (b, o, n) => ((SfCheckBox)b).StateChanged?.Invoke(b, EventArgs.Empty));
        public static readonly BindableProperty CheckedColorProperty =
            BindableProperty.Create(nameof(CheckedColor), typeof(Color), typeof(SfCheckBox), Color.Default);
        public static readonly BindableProperty ControlSizeProperty =
            BindableProperty.Create(nameof(ControlSize), typeof(double), typeof(SfCheckBox), 0d);
        public static readonly BindableProperty IsThreeStateProperty =
            BindableProperty.Create(nameof(IsThreeState), typeof(bool), typeof(SfCheckBox), false);

        public event EventHandler StateChanged;

        public bool IsChecked { get => (bool)GetValue(IsCheckedProperty); set => SetValue(IsCheckedProperty, value); }
        public Color CheckedColor { get => (Color)GetValue(CheckedColorProperty); set => SetValue(CheckedColorProperty, value); }
        public double ControlSize { get => (double)GetValue(ControlSizeProperty); set => SetValue(ControlSizeProperty, value); }
        public bool IsThreeState { get => (bool)GetValue(IsThreeStateProperty); set => SetValue(IsThreeStateProperty, value); }

        protected override void OnClicked() => IsChecked = !IsChecked;
    }
}
