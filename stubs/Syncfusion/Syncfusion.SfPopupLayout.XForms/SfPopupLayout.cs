// Stand-in for Syncfusion.XForms.PopupLayout.SfPopupLayout (Syncfusion.SfPopupLayout.XForms, not served
// here): a layout that shows its Content and, while open (IsOpen, Show), its PopupView over it as a
// real child view; Dismiss hides it. A popup layout that stands in no page (one kept in a view's
// resources) shows its PopupView on a modal page over the current page, with that page's
// BindingContext where it has none of its own, and Dismiss takes that page away.
using System.Linq;
using Xamarin.Forms;

namespace Syncfusion.XForms.PopupLayout
{
    [ContentProperty(nameof(Content))]
    public class SfPopupLayout : Grid
    {
        private ContentPage _modalPage;

        public static readonly BindableProperty ContentProperty =
            BindableProperty.Create(nameof(Content), typeof(View), typeof(SfPopupLayout), null,
                propertyChanged: (b, o, n) => ((SfPopupLayout)b).OnContentChanged((View)o, (View)n));
        public static readonly BindableProperty PopupViewProperty =
            BindableProperty.Create(nameof(PopupView), typeof(PopupView), typeof(SfPopupLayout), null,
                propertyChanged: (b, o, n) => ((SfPopupLayout)b).OnPopupViewChanged((PopupView)o, (PopupView)n));
        public static readonly BindableProperty IsOpenProperty =
            BindableProperty.Create(nameof(IsOpen), typeof(bool), typeof(SfPopupLayout), false, BindingMode.TwoWay,
                propertyChanged: (b, o, n) => ((SfPopupLayout)b).OnIsOpenChanged((bool)n));
        /// <summary>
        /// OverlayMode is stored but read nowhere here, so no dimmed or blurred layer covers the
        /// page behind the popup, unlike Syncfusion, which draws one.
        /// </summary>
        public static readonly BindableProperty OverlayModeProperty =
            BindableProperty.Create(nameof(OverlayMode), typeof(OverlayMode), typeof(SfPopupLayout), OverlayMode.Transparent);
        /// <summary>
        /// StaysOpen is stored but read nowhere here, so a touch outside the popup never closes it,
        /// unlike Syncfusion, where false lets such a touch dismiss the popup.
        /// </summary>
        public static readonly BindableProperty StaysOpenProperty =
            BindableProperty.Create(nameof(StaysOpen), typeof(bool), typeof(SfPopupLayout), false);

        public SfPopupLayout()
        {
            PopupView = new PopupView();
        }

        public View Content { get => (View)GetValue(ContentProperty); set => SetValue(ContentProperty, value); }
        public PopupView PopupView { get => (PopupView)GetValue(PopupViewProperty); set => SetValue(PopupViewProperty, value); }
        public bool IsOpen { get => (bool)GetValue(IsOpenProperty); set => SetValue(IsOpenProperty, value); }
        public OverlayMode OverlayMode { get => (OverlayMode)GetValue(OverlayModeProperty); set => SetValue(OverlayModeProperty, value); }
        public bool StaysOpen { get => (bool)GetValue(StaysOpenProperty); set => SetValue(StaysOpenProperty, value); }

        public void Show() => IsOpen = true;

        /// <summary>Shows the popup; the flag says whether it is placed relative to a view, which the stand-in ignores.</summary>
        public void Show(bool isRelative) => IsOpen = true;

        public void Dismiss() => IsOpen = false;

        private void OnContentChanged(View oldContent, View newContent)
        {
            if (oldContent != null) Children.Remove(oldContent);
            if (newContent != null) Children.Insert(0, newContent);
        }

        private void OnPopupViewChanged(PopupView oldView, PopupView newView)
        {
            if (oldView != null)
            {
                oldView.Closing -= OnPopupClosing;
                Children.Remove(oldView);
            }
            if (newView != null)
            {
                newView.Closing += OnPopupClosing;
                newView.IsVisible = false;
                if (IsOpen) OnIsOpenChanged(true);
            }
        }

        private void OnPopupClosing(object sender, System.EventArgs e) => Dismiss();

        private void OnIsOpenChanged(bool isOpen)
        {
            var popupView = PopupView;
            if (popupView == null) return;
            if (isOpen)
            {
                popupView.Build();
                popupView.IsVisible = true;
                if (Parent == null && _modalPage == null) ShowOnModalPage(popupView);
                else if (_modalPage == null && !Children.Contains(popupView)) Children.Add(popupView);
            }
            else
            {
                popupView.IsVisible = false;
                if (_modalPage != null)
                {
                    var page = _modalPage;
                    _modalPage = null;
                    page.Content = null;
                    var navigation = Application.Current?.MainPage?.Navigation;
                    if (navigation != null && navigation.ModalStack.Contains(page)) navigation.PopModalAsync(false);
                }
                else
                {
                    Children.Remove(popupView);
                }
            }
        }

        private void ShowOnModalPage(PopupView popupView)
        {
            var mainPage = Application.Current?.MainPage;
            if (mainPage == null) return;
            var current = mainPage.Navigation.ModalStack.LastOrDefault()
                ?? (mainPage as NavigationPage)?.CurrentPage ?? mainPage;
            if (BindingContext == null) BindingContext = current.BindingContext;
            if (!Children.Contains(popupView)) Children.Add(popupView);
            _modalPage = new ContentPage { Content = this, BindingContext = BindingContext };
            mainPage.Navigation.PushModalAsync(_modalPage, false);
        }
    }
}
