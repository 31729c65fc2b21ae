/*
 * Builds the template for one status legend entry: a small white-outlined, rounded label whose
 * text and fill color come from the status item it is bound to.
 */
using Xamarin.Forms;
using Syncfusion.XForms.Buttons;
using NormeVia;
using LormeTia;
using ZXing;
using ZXing.Net.Mobile.Forms;
using Syncfusion.XForms.Border;

namespace LanviVel.Views
{
    public partial class SeatingChartView : ContentPage
    {
        private static DataTemplate CreateTableStatusTemplate()
        {
            // The factory runs once per displayed item, so each entry gets its own label, border
            // and grid, and the bindings resolve against that item.
            return new DataTemplate(() =>
            {
                var statusLabel = new Label
                {
                    FontAttributes = FontAttributes.Bold,
                    FontSize = 9,
                    HorizontalTextAlignment = TextAlignment.Center,
                    TextColor = Color.White,
                    VerticalTextAlignment = TextAlignment.Center
                };
                statusLabel.SetBinding(Label.TextProperty, nameof(TableStatusDefinition.Description));

                // A corner radius of 11 on a height of 25 leaves only about 1.5 straight units per
                // side, so the ends look nearly round.
                var statusBorder = new SfBorder
                {
                    Margin = new Thickness(5),
                    Padding = new Thickness(0),
                    BorderColor = Color.White,
                    BorderWidth = 1,
                    CornerRadius = new Thickness(11),
                    HeightRequest = 25,
                    Content = statusLabel
                };
                // Only the fill follows the status color; the white outline and text stay fixed,
                // which keeps the text readable on any fill.
                statusBorder.SetBinding(SfBorder.BackgroundColorProperty, nameof(TableStatusDefinition.XamarinColor));

                var statusGrid = new Grid
                {
                    Margin = new Thickness(5, 0, 0, 0)
                };
                // The grid's left margin of 5 adds to the border's own margin of 5, so entries are
                // inset by 10 on the left.
                statusGrid.Children.Add(statusBorder);
                return statusGrid;
            });
        }
    }
}
