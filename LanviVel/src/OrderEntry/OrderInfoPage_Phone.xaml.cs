/*
 * Builds the phone order-info page, whose binding context is the OrderEntryViewModel taken from
 * the shared service container. A button template for order types reaches that view model through
 * orderInfoView, because inside a template the binding context is the OrderType item itself. Each
 * button's background comes from a multi-binding that gives the converter the current order type
 * id, the item's id and two colour names. Converters are looked up in the page resources first,
 * then in the application resources.
 */
using CommunityToolkit.Mvvm.DependencyInjection;
using System;
using Xamarin.Forms;
using NormeVia.ViewModels.OrderEntry;
using LormeTia;
using Syncfusion.SfNumericUpDown.XForms;
using Microsoft.AppCenter.Crashes;
using LanviVel.ViewModels;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [Xamarin.Forms.Xaml.XamlCompilation(Xamarin.Forms.Xaml.XamlCompilationOptions.Compile)]
    public partial class OrderInfoPage_Phone : ContentPage
    {
        public OrderInfoPage_Phone()
        {
            // Failures are reported to App Center rather than thrown, so the page is still
            // created; if InitializeComponent fails, BindingContext stays unset.
            try
            {
                InitializeComponent();
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }

        void ScrollOrderTypeIntoView(OrderType orderType)
        {

        }

        private DataTemplate CreateOrderTypeButtonTemplate() {
            return new DataTemplate(() => {
                // The converter receives the values in the order they are added: current order
                // type id, this item's id, then the two colour names given as constant string
                // sources.
                var backgroundBinding = new MultiBinding {
                    Converter = (IMultiValueConverter)FindResource("IntEqualityMultiButtonColorConverter")
                };
                backgroundBinding.Bindings.Add(new Binding("BindingContext.CurrentOrderInfo.OrderTypeId", source: orderInfoView));
                backgroundBinding.Bindings.Add(new Binding(nameof(OrderType.OrderTypeId)));
                backgroundBinding.Bindings.Add(new Binding(".", source: "Gray"));
                backgroundBinding.Bindings.Add(new Binding(".", source: "Red"));

                var label = new Label {
                    FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                    HorizontalTextAlignment = TextAlignment.Center,
                    TextColor = Color.White,
                    VerticalTextAlignment = TextAlignment.Center
                };
                label.SetBinding(Label.TextProperty, nameof(OrderType.OrderType1));

                var button = new SfButton {
                    Margin = new Thickness(5, 10),
                    Padding = new Thickness(0),
                    BorderColor = Color.White,
                    BorderWidth = 1,
                    FontAttributes = FontAttributes.Bold,
                    HorizontalOptions = LayoutOptions.Fill,
                    WidthRequest = 90
                };
                // Tapping a button passes the item's OrderTypeId to the view model's
                // ChangeOrderTypeCommand, not to the item.
                button.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.ChangeOrderTypeCommand", source: orderInfoView));
                button.SetBinding(SfButton.CommandParameterProperty, nameof(OrderType.OrderTypeId));
                button.SetValue(SfBorder.CornerRadiusProperty, new Thickness(12));
                button.SetBinding(SfButton.BackgroundColorProperty, backgroundBinding);
                button.SetValue(SfButton.ContentProperty, label);
                return button;
            });
        }

        /// <summary>
        /// Page resources win over application resources with the same key. The fallback indexer
        /// has no TryGetValue guard, so a key missing from both fails there.
        /// </summary>
        private object FindResource(string key) {
            if (Resources != null && Resources.TryGetValue(key, out var value)) {
                return value;
            }
            return Application.Current.Resources[key];
        }
    
    }
}
