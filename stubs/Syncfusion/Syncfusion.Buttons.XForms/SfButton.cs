// Stand-in for Syncfusion.XForms.Buttons.SfButton (Syncfusion.Buttons.XForms, not served here):
// a bordered ContentView that shows its Content, or else its Text as a label, as real child views,
// and that is a button to Xamarin.Forms (IButtonController: SendClicked raises Clicked and runs
// Command with CommandParameter). A tap on it does the same.
using System;
using System.Windows.Input;
using Syncfusion.XForms.Border;
using Xamarin.Forms;

namespace Syncfusion.XForms.Buttons
{
    /// <summary>
    /// A tap runs SendClicked, which raises Clicked and then runs Command. Pressed and Released
    /// fire only when a caller invokes SendPressed or SendReleased. Syncfusion's SfButton, by
    /// contrast, raises them itself when a touch goes down and up.
    /// </summary>
    public class SfButton : SfBorder, IButtonController
    {
        private readonly Label _textLabel = new Label();
        private bool _showsText;

        public static readonly BindableProperty TextProperty =
            BindableProperty.Create(nameof(Text), typeof(string), typeof(SfButton), null,
                propertyChanged: (b, o, n) => ((SfButton)b)._textLabel.Text = (string)n);
        public static readonly BindableProperty TextColorProperty =
            BindableProperty.Create(nameof(TextColor), typeof(Color), typeof(SfButton), Color.Default,
                propertyChanged: (b, o, n) => ((SfButton)b)._textLabel.TextColor = (Color)n);
        public static readonly BindableProperty FontSizeProperty =
            BindableProperty.Create(nameof(FontSize), typeof(double), typeof(SfButton), -1d,
                propertyChanged: (b, o, n) => { if ((double)n > 0) ((SfButton)b)._textLabel.FontSize = (double)n; });
        public static readonly BindableProperty FontAttributesProperty =
            BindableProperty.Create(nameof(FontAttributes), typeof(FontAttributes), typeof(SfButton), FontAttributes.None,
                propertyChanged: (b, o, n) => ((SfButton)b)._textLabel.FontAttributes = (FontAttributes)n);
        public static readonly BindableProperty FontFamilyProperty =
            BindableProperty.Create(nameof(FontFamily), typeof(string), typeof(SfButton), null,
                propertyChanged: (b, o, n) => ((SfButton)b)._textLabel.FontFamily = (string)n);
        public static readonly BindableProperty HorizontalTextAlignmentProperty =
            BindableProperty.Create(nameof(HorizontalTextAlignment), typeof(TextAlignment), typeof(SfButton), TextAlignment.Center,
                propertyChanged: (b, o, n) => ((SfButton)b)._textLabel.HorizontalTextAlignment = (TextAlignment)n);
        public static readonly BindableProperty VerticalTextAlignmentProperty =
            BindableProperty.Create(nameof(VerticalTextAlignment), typeof(TextAlignment), typeof(SfButton), TextAlignment.Center,
                propertyChanged: (b, o, n) => ((SfButton)b)._textLabel.VerticalTextAlignment = (TextAlignment)n);
        public static readonly BindableProperty CommandProperty =
            BindableProperty.Create(nameof(Command), typeof(ICommand), typeof(SfButton), null);
        public static readonly BindableProperty CommandParameterProperty =
            BindableProperty.Create(nameof(CommandParameter), typeof(object), typeof(SfButton), null);

        public event EventHandler Clicked;
        public event EventHandler Pressed;
        public event EventHandler Released;

        public SfButton()
        {
            _textLabel.HorizontalTextAlignment = TextAlignment.Center;
            _textLabel.VerticalTextAlignment = TextAlignment.Center;
            _showsText = true;
            Content = _textLabel;
            var tap = new TapGestureRecognizer();
            tap.Tapped += (s, e) => SendClicked();
            GestureRecognizers.Add(tap);
        }

        public string Text { get => (string)GetValue(TextProperty); set => SetValue(TextProperty, value); }
        public Color TextColor { get => (Color)GetValue(TextColorProperty); set => SetValue(TextColorProperty, value); }
        [TypeConverter(typeof(FontSizeConverter))]
        public double FontSize { get => (double)GetValue(FontSizeProperty); set => SetValue(FontSizeProperty, value); }
        public FontAttributes FontAttributes { get => (FontAttributes)GetValue(FontAttributesProperty); set => SetValue(FontAttributesProperty, value); }
        public string FontFamily { get => (string)GetValue(FontFamilyProperty); set => SetValue(FontFamilyProperty, value); }
        public TextAlignment HorizontalTextAlignment { get => (TextAlignment)GetValue(HorizontalTextAlignmentProperty); set => SetValue(HorizontalTextAlignmentProperty, value); }
        public TextAlignment VerticalTextAlignment { get => (TextAlignment)GetValue(VerticalTextAlignmentProperty); set => SetValue(VerticalTextAlignmentProperty, value); }
        public ICommand Command { get => (ICommand)GetValue(CommandProperty); set => SetValue(CommandProperty, value); }
        public object CommandParameter { get => GetValue(CommandParameterProperty); set => SetValue(CommandParameterProperty, value); }

        /// <summary>True while the button shows its own text label (no Content was given).</summary>
        protected bool ShowsText => _showsText;

        protected override void OnPropertyChanged(string propertyName = null)
        {
            base.OnPropertyChanged(propertyName);
            if (propertyName == ContentProperty.PropertyName) _showsText = ReferenceEquals(Content, _textLabel);
        }

        public void SendClicked()
        {
            if (!IsEnabled) return;
            OnClicked();
            Clicked?.Invoke(this, EventArgs.Empty);
            var command = Command;
            if (command != null && command.CanExecute(CommandParameter)) command.Execute(CommandParameter);
        }

        /// <summary>What a button of this kind does itself before its handlers and command run.</summary>
        protected virtual void OnClicked()
        {
        }

        public void SendPressed() => Pressed?.Invoke(this, EventArgs.Empty);

        public void SendReleased() => Released?.Invoke(this, EventArgs.Empty);
    }
}
