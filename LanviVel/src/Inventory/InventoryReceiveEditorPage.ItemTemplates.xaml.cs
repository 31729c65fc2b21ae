/*
 * Builds two item templates, each making a small, vertically centred label that shows one property
 * of its item.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

using LormeTia;
using Syncfusion.XForms.ComboBox;
using Syncfusion.SfNumericTextBox.XForms;

namespace LanviVel.Views.Inventory
{
    public partial class InventoryReceiveEditorPage : ContentPage
    {
        private static DataTemplate CreateSupplierItemTemplate()
        {
            // The factory runs for every view created from the template, so items never share a
            // Label.
            return new DataTemplate(() =>
            {
                var label = new Label
                {
                    FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                    VerticalOptions = LayoutOptions.Center
                };
                // nameof yields the binding path, resolved against each item's binding context,
                // and follows property renames.
                label.SetBinding(Label.TextProperty, nameof(Supplier.Supplier1));
                return label;
            });
        }

        private static DataTemplate CreateDescriptionItemTemplate()
        {
            return new DataTemplate(() =>
            {
                var label = new Label
                {
                    FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                    VerticalOptions = LayoutOptions.Center
                };
                // Differs from the supplier template only in the bound property.
                label.SetBinding(Label.TextProperty, nameof(DescriptionIntegerValuePair.Description));
                return label;
            });
        }
    }
}
