/*
 * Builds each button of an order-type list in code. The button shows the item's order type text
 * and sends the item's OrderTypeId to the page view model's ChangeOrderTypeCommand. It colors
 * itself by comparing that id with the current order's type, using a converter looked up by key.
 * Names and resources are found by walking parentValues nearest first. Names fall back to root and
 * resources to the application dictionary. Both fields are read on every LoadDataTemplate call.
 */
using System;
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using Syncfusion.XForms.ComboBox;
using Xamarin.Forms;
using Xamarin.Forms.Internals;
using Xamarin.Forms.Xaml;
// ReSharper disable once CheckNamespace
using LanviVel.Resources;
using Microsoft.AppCenter.Crashes;

namespace LanviVel.Views.OrderEntry
{
    public partial class OrderInfoPage
    {
        private sealed partial class OrderTypeButtonTemplate
        {
            /// <summary>The template and the views around the list that it is used in, nearest first.</summary>
            internal object[] parentValues;

            /// <summary>The page whose order types the buttons show.</summary>
            internal OrderInfoPage root;

            internal object LoadDataTemplate()
            {
                // A named element from the surrounding scopes comes first; if none is found, the
                // page itself becomes the binding source.
                var orderInfoView = FindByName("orderInfoView") ?? root;

                var button = new SfButton();
                button.SetValue(View.MarginProperty, new Thickness(5d, 10d));
                button.SetValue(SfButton.PaddingProperty, new Thickness(0d));
                button.SetValue(SfButton.BorderColorProperty, Color.White);
                button.SetValue(SfButton.BorderWidthProperty, 1d);
                // The command lives on the page's view model, not on the item, so the source is
                // the named page element, else the page the template was made for.
                button.SetBinding(SfButton.CommandProperty,
                    new Binding("BindingContext.ChangeOrderTypeCommand", source: orderInfoView));
                // This binding has no source, so it reads from the item that is the button's
                // binding context.
                button.SetBinding(SfButton.CommandParameterProperty, new Binding("OrderTypeId"));
                button.SetValue(SfBorder.CornerRadiusProperty, new Thickness(12d));
                button.SetValue(SfButton.FontAttributesProperty, FontAttributes.Bold);
                button.SetValue(View.HorizontalOptionsProperty, LayoutOptions.Fill);
                button.SetBinding(SfButton.TextProperty, new Binding("OrderType1"));
                button.SetValue(VisualElement.WidthRequestProperty, 90d);

                // Casting a null resource gives a null converter, but a resource under this key
                // that is not an IMultiValueConverter throws InvalidCastException.
                var backgroundBinding = new MultiBinding
                {
                    Converter = (IMultiValueConverter)FindResource("IntEqualityMultiButtonColorConverter")
                };
                // The converter gets its values in order: the current order's type id, this item's
                // id, then the fixed strings "Gray" and "Red" (a "." path over a string source
                // yields the string itself). Reordering these changes what it compares.
                backgroundBinding.Bindings.Add(
                    new Binding("BindingContext.CurrentOrderInfo.OrderTypeId", source: orderInfoView));
                backgroundBinding.Bindings.Add(new Binding("OrderTypeId"));
                backgroundBinding.Bindings.Add(new Binding(".", source: "Gray"));
                backgroundBinding.Bindings.Add(new Binding(".", source: "Red"));
                button.SetBinding(SfButton.BackgroundColorProperty, backgroundBinding);

                return button;
            }

            private object FindByName(string name)
            {
                // With no scopes, the caller falls back to root.
                if (parentValues == null)
                {
                    return null;
                }

                // The first scope that knows the name wins, so a nearer view hides an outer one
                // with the same name.
                foreach (var value in parentValues)
                {
                    // Values that are not bindable or have no name scope are skipped.
                    if (value is BindableObject bindable && NameScope.GetNameScope(bindable) is INameScope scope)
                    {
                        var found = scope.FindByName(name);
                        if (found != null)
                        {
                            return found;
                        }
                    }
                }

                return null;
            }

            private object FindResource(string key)
            {
                if (parentValues != null)
                {
                    foreach (var value in parentValues)
                    {
                        // Only each element's own Resources dictionary is checked.
                        if (value is VisualElement element && element.Resources != null
                            && element.Resources.TryGetValue(key, out var resource))
                        {
                            return resource;
                        }
                    }
                }

                // The application dictionary is searched last. A key found nowhere returns null.
                if (Application.Current?.Resources != null
                    && Application.Current.Resources.TryGetValue(key, out var appResource))
                {
                    return appResource;
                }

                return null;
            }
        }
    }
}
