// Stand-in for Syncfusion.XForms.PopupLayout.PopupView (Syncfusion.SfPopupLayout.XForms, not served
// here): the popup's header (HeaderTemplate, else HeaderTitle), content (ContentTemplate) and footer
// (accept and, with AppearanceMode.TwoButton, decline buttons), all real child views. Accept runs
// AcceptCommand, decline runs DeclineCommand; either closes the popup.
using System;
using System.Windows.Input;
using Xamarin.Forms;

namespace Syncfusion.XForms.PopupLayout
{
    public class PopupView : ContentView
    {
        public static readonly BindableProperty HeaderTitleProperty =
            BindableProperty.Create(nameof(HeaderTitle), typeof(string), typeof(PopupView), null);
        public static readonly BindableProperty AcceptButtonTextProperty =
            BindableProperty.Create(nameof(AcceptButtonText), typeof(string), typeof(PopupView), "ACCEPT");
        public static readonly BindableProperty DeclineButtonTextProperty =
            BindableProperty.Create(nameof(DeclineButtonText), typeof(string), typeof(PopupView), "DECLINE");
        public static readonly BindableProperty AcceptCommandProperty =
            BindableProperty.Create(nameof(AcceptCommand), typeof(ICommand), typeof(PopupView), null);
        public static readonly BindableProperty DeclineCommandProperty =
            BindableProperty.Create(nameof(DeclineCommand), typeof(ICommand), typeof(PopupView), null);
        public static readonly BindableProperty AppearanceModeProperty =
            BindableProperty.Create(nameof(AppearanceMode), typeof(AppearanceMode), typeof(PopupView), AppearanceMode.OneButton);
        public static readonly BindableProperty ShowHeaderProperty =
            BindableProperty.Create(nameof(ShowHeader), typeof(bool), typeof(PopupView), true);
        public static readonly BindableProperty ShowFooterProperty =
            BindableProperty.Create(nameof(ShowFooter), typeof(bool), typeof(PopupView), true);
        public static readonly BindableProperty ShowCloseButtonProperty =
            BindableProperty.Create(nameof(ShowCloseButton), typeof(bool), typeof(PopupView), false);
        /// <summary>
        /// HeaderHeight is stored but Build never reads it, so the header here takes its natural
        /// height, unlike Syncfusion, which gives the header that height.
        /// </summary>
        public static readonly BindableProperty HeaderHeightProperty =
            BindableProperty.Create(nameof(HeaderHeight), typeof(double), typeof(PopupView), -1d);
        public static readonly BindableProperty HeaderTemplateProperty =
            BindableProperty.Create(nameof(HeaderTemplate), typeof(DataTemplate), typeof(PopupView), null);
        public static readonly BindableProperty ContentTemplateProperty =
            BindableProperty.Create(nameof(ContentTemplate), typeof(DataTemplate), typeof(PopupView), null);
        public static readonly BindableProperty FooterTemplateProperty =
            BindableProperty.Create(nameof(FooterTemplate), typeof(DataTemplate), typeof(PopupView), null);
        /// <summary>
        /// No view here reads PopupStyle, so its colours, header font size and blur never show,
        /// unlike Syncfusion, which paints the header, buttons and overlay with them.
        /// </summary>
        public static readonly BindableProperty PopupStyleProperty =
            BindableProperty.Create(nameof(PopupStyle), typeof(PopupStyle), typeof(PopupView), null);

        /// <summary>Raised when a footer button or the close button asks the popup to close.</summary>
        internal event EventHandler Closing;

        public string HeaderTitle { get => (string)GetValue(HeaderTitleProperty); set => SetValue(HeaderTitleProperty, value); }
        public string AcceptButtonText { get => (string)GetValue(AcceptButtonTextProperty); set => SetValue(AcceptButtonTextProperty, value); }
        public string DeclineButtonText { get => (string)GetValue(DeclineButtonTextProperty); set => SetValue(DeclineButtonTextProperty, value); }
        public ICommand AcceptCommand { get => (ICommand)GetValue(AcceptCommandProperty); set => SetValue(AcceptCommandProperty, value); }
        public ICommand DeclineCommand { get => (ICommand)GetValue(DeclineCommandProperty); set => SetValue(DeclineCommandProperty, value); }
        public AppearanceMode AppearanceMode { get => (AppearanceMode)GetValue(AppearanceModeProperty); set => SetValue(AppearanceModeProperty, value); }
        public bool ShowHeader { get => (bool)GetValue(ShowHeaderProperty); set => SetValue(ShowHeaderProperty, value); }
        public bool ShowFooter { get => (bool)GetValue(ShowFooterProperty); set => SetValue(ShowFooterProperty, value); }
        public bool ShowCloseButton { get => (bool)GetValue(ShowCloseButtonProperty); set => SetValue(ShowCloseButtonProperty, value); }
        public double HeaderHeight { get => (double)GetValue(HeaderHeightProperty); set => SetValue(HeaderHeightProperty, value); }
        public DataTemplate HeaderTemplate { get => (DataTemplate)GetValue(HeaderTemplateProperty); set => SetValue(HeaderTemplateProperty, value); }
        public DataTemplate ContentTemplate { get => (DataTemplate)GetValue(ContentTemplateProperty); set => SetValue(ContentTemplateProperty, value); }
        public DataTemplate FooterTemplate { get => (DataTemplate)GetValue(FooterTemplateProperty); set => SetValue(FooterTemplateProperty, value); }
        public PopupStyle PopupStyle { get => (PopupStyle)GetValue(PopupStyleProperty); set => SetValue(PopupStyleProperty, value); }

        /// <summary>Makes the popup's views from its templates and settings, as it opens.</summary>
        internal void Build()
        {
            var stack = new StackLayout();
            if (ShowHeader)
            {
                var header = HeaderTemplate?.CreateContent() as View;
                if (header == null && !string.IsNullOrEmpty(HeaderTitle)) header = new Label { Text = HeaderTitle };
                if (header != null) stack.Children.Add(header);
            }
            if (ContentTemplate?.CreateContent() is View content) stack.Children.Add(content);
            // The close button here is a plain "X" button placed between the content and the
            // footer, whereas Syncfusion shows its close icon in the header.
            if (ShowCloseButton) stack.Children.Add(CreateButton("X", null));
            if (ShowFooter)
            {
                if (FooterTemplate?.CreateContent() is View footer) stack.Children.Add(footer);
                else
                {
                    var buttons = new StackLayout { Orientation = StackOrientation.Horizontal };
                    if (AppearanceMode == AppearanceMode.TwoButton)
                    {
                        var decline = CreateButton(null, DeclineCommandProperty);
                        decline.SetBinding(Button.TextProperty, new Binding(nameof(DeclineButtonText), source: this));
                        buttons.Children.Add(decline);
                    }
                    var accept = CreateButton(null, AcceptCommandProperty);
                    accept.SetBinding(Button.TextProperty, new Binding(nameof(AcceptButtonText), source: this));
                    buttons.Children.Add(accept);
                    stack.Children.Add(buttons);
                }
            }
            Content = stack;
        }

        private Button CreateButton(string text, BindableProperty commandProperty)
        {
            var button = new Button { Text = text };
            button.Clicked += (s, e) =>
            {
                Closing?.Invoke(this, EventArgs.Empty);
                var command = commandProperty == null ? null : (ICommand)GetValue(commandProperty);
                if (command != null && command.CanExecute(null)) command.Execute(null);
            };
            return button;
        }
    }
}
