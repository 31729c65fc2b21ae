using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry
{
    /// <summary>
    /// The header and content views of the order entry confirmation popups (submit order, cancel
    /// order); each call makes new views, bound to the popup's BindingContext (the order entry
    /// view model).
    /// </summary>
    public static class OrderDialogTemplates
    {
        /// <summary>"Confirm submit order" as the submit popup's header.</summary>
        public static object SubmitConfirmationHeader()
        {
            var label = new Label { FontAttributes = FontAttributes.Bold, FontSize = 12, LineBreakMode = LineBreakMode.WordWrap, TextColor = Color.DimGray };
            label.SetBinding(Label.TextProperty, CombineStrings(new Binding("TT_CONFIRM"), new Binding("TT_SUBMIT"), new Binding("TT_ORDER")));
            return new StackLayout { Padding = new Thickness(20, 10, 0, 0), Children = { label } };
        }

        /// <summary>"Submit order ?" as the submit popup's question.</summary>
        public static object SubmitConfirmationContent()
        {
            var label = new Label { BackgroundColor = Color.White, FontSize = 12, TextColor = Color.DimGray };
            label.SetBinding(Label.TextProperty, CombineStrings(new Binding("TT_SUBMIT"), new Binding("TT_ORDER"), new Binding(".", source: "?")));
            return new StackLayout { Padding = new Thickness(20, 10, 5, 5), BackgroundColor = Color.White, Orientation = StackOrientation.Horizontal, Children = { label } };
        }

        /// <summary>"Cancel order" as the cancel popup's header.</summary>
        public static object CancelOrderHeader()
        {
            var label = new Label { FontAttributes = FontAttributes.Bold, FontSize = 12, TextColor = Color.DimGray };
            label.SetBinding(Label.TextProperty, "TT_CANCELORDER");
            return new StackLayout { Padding = new Thickness(20, 10, 0, 0), Children = { label } };
        }

        /// <summary>The cancel popup's question, whether the order is to be cancelled.</summary>
        public static object CancelOrderContent()
        {
            var label = new Label { FontSize = 12, LineBreakMode = LineBreakMode.WordWrap, TextColor = Color.DimGray };
            label.SetBinding(Label.TextProperty, "TT_CANCELORDERCONFIRMATIONTEXT");
            return new StackLayout { Padding = new Thickness(20, 10, 5, 5), BackgroundColor = Color.White, Children = { label } };
        }

        private static MultiBinding CombineStrings(params BindingBase[] parts)
        {
            var multiBinding = new MultiBinding { Converter = (IMultiValueConverter)Application.Current.Resources["CombineStringsConverter"] };
            foreach (var part in parts) multiBinding.Bindings.Add(part);
            return multiBinding;
        }
    }
}
