/*
 * Builds a data template that turns each bound item into a tappable table shape, placed at
 * absolute coordinates, with its name drawn over a filled outline. A new button, path and label
 * are created each time the template's factory runs.
 */
using LormeTia;
using Syncfusion.XForms.Buttons;
using Xamarin.Forms;
using Xamarin.Forms.Shapes;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views
{
    public partial class SeatingChartView : ContentPage
    {
        /// <summary>
        /// The DataTemplate is returned typed as object, so callers must cast it or assign it where
        /// a template is expected.
        /// </summary>
        public object LoadDataTemplate()
        {
            DataTemplate temp = new DataTemplate(() =>
            {
                SfButton btnTable = new SfButton();
                btnTable.BackgroundColor = Color.Transparent;
                btnTable.BorderColor = Color.Transparent;
                btnTable.Padding = new Thickness(0);
                btnTable.SetBinding(AbsoluteLayout.LayoutBoundsProperty, "Rectangle");
                // With no flags, the bound Rectangle is read as absolute position and size, not
                // proportions.
                AbsoluteLayout.SetLayoutFlags(btnTable, AbsoluteLayoutFlags.None);
                btnTable.BorderThickness = new Thickness(0);
                // The binding source is the page element named "seatingChartView", so the command
                // comes from the page's view model rather than the item.
                btnTable.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.TableSelectedCommand", 
                    source: FindByName("seatingChartView")));
                btnTable.SetBinding(SfButton.CommandParameterProperty, "SeatingChartId");
                btnTable.HorizontalOptions = LayoutOptions.Start;
                // When ImageOnly is true, taps pass through the button, so the table is drawn but
                // never runs the command.
                btnTable.SetBinding(SfButton.InputTransparentProperty, "ImageOnly");
                btnTable.SetBinding(SfButton.IsVisibleProperty, "IsVisible");
                btnTable.VerticalTextAlignment = TextAlignment.Center;
                Path pathTable = new Path();
                // Uniform stretch scales the geometry to the button's bounds while keeping its
                // aspect ratio.
                pathTable.Aspect = Stretch.Uniform;
                pathTable.SetBinding(Path.DataProperty, "GeometryGroup");
                pathTable.SetBinding(Shape.FillProperty, "ButtonColor");
                pathTable.SetBinding(Shape.StrokeProperty, "ButtonColor");
                pathTable.StrokeThickness = 0;
                Grid grid = new Grid();
                grid.Children.Add(pathTable);
                Label tableLabel = new Label();
                tableLabel.FontAttributes = FontAttributes.Bold;
                tableLabel.FontSize = Device.GetNamedSize(NamedSize.Medium, tableLabel);
                tableLabel.HorizontalTextAlignment = TextAlignment.Center;
                tableLabel.SetBinding(Label.TextProperty, "DisplayName");
                tableLabel.TextColor = Color.White;
                tableLabel.VerticalTextAlignment = TextAlignment.Center;
                // The label is added after the path in the same grid cell, so it draws on top of
                // the shape.
                grid.Children.Add(tableLabel);
                btnTable.Content = grid; 
                return btnTable;
            });
            return temp;
        }
    }
}
