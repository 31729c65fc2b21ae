/*
 * Builds a guest check view from its compiled XAML and defines two nested builders for a
 * cancel-order confirmation: one makes a bold title, the other a smaller gray body text. Each
 * builder returns a new padded StackLayout holding one label whose text binds one-way to a view
 * model property.
 */
using CommunityToolkit.Mvvm.Messaging;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using CommunityToolkit.Mvvm.Input;
using Syncfusion.XForms.PopupLayout;
using NormeVia.ViewModels.OrderEntry;
using NormeVia.ViewModels.Base;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class GuestCheckView : ContentView
    {
        public GuestCheckView()
        {
            // Creates the XAML-defined elements; named elements are null until this runs.
            InitializeComponent();
        }

        private sealed partial class CancelOrderTitleTemplate
        {
            /// <summary>
            /// Each call builds a new layout, so instances are never shared between views.
            /// </summary>
            internal object LoadDataTemplate()
            {
                var layout = new StackLayout
                {
                    Padding = new Thickness(20, 10, 0, 0)
                };

                var label = new Label
                {
                    FontAttributes = FontAttributes.Bold,
                    FontSize = 12,
                    LineBreakMode = LineBreakMode.WordWrap,
                    TextColor = Color.DimGray
                };
                // The path comes from nameof, so renaming the property breaks compilation. It
                // resolves against the binding context the label inherits.
                label.SetBinding(Label.TextProperty, new Binding(nameof(BaseViewModel.TT_CANCELORDERCONFIRMATION), BindingMode.OneWay));

                layout.Children.Add(label);
                return layout;
            }
        }

        private sealed class CancelOrderTextTemplate
        {
            internal object[] parentValues;
            internal GuestCheckView root;

            internal object LoadDataTemplate()
            {
                var layout = new StackLayout
                {
                    Padding = new Thickness(20, 10, 5, 5),
                    BackgroundColor = Color.White
                };

                var label = new Label
                {
                    BackgroundColor = Color.White,
                    FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                    LineBreakMode = LineBreakMode.WordWrap,
                    TextColor = Color.Gray
                };
                label.SetBinding(Label.TextProperty, new Binding(nameof(OrderEntryViewModel.TT_CANCELORDERCONFIRMATIONTEXT), BindingMode.OneWay));

                layout.Children.Add(label);
                return layout;
            }
        }
    
    }
}
