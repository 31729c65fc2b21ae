/*
 * Builds the item template for a table's orders: each order appears as a rounded button showing a
 * ticket caption and a formatted total. Every button runs the view's TableInUseSelectOrderCommand
 * with its own order item as the parameter. Converters come from GetStaticResource, which checks
 * the view's resources before the application's.
 */
using LanviVel.ViewModels;
using LanviVel.Views.SeatingChart;
using LormeTia;
using Syncfusion.XForms.Buttons;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.SeatingChart
{
    public partial class SeatingChartTableStatus : ContentView
    {
        //Template showing an order of the table as a button with ticket number and total
        private DataTemplate CreateOrderTemplate()
        {
            // The factory runs once for each item, so every order gets its own button and labels,
            // and bindings without a source resolve against that item.
            return new DataTemplate(() =>
            {
                var orderButton = new SfButton
                {
                    Margin = new Thickness(5),
                    Padding = new Thickness(0),
                    BackgroundColor = Color.DarkSlateGray,
                    BorderColor = Color.White,
                    BorderWidth = 2,
                    CornerRadius = new Thickness(20),
                    HeightRequest = 45
                };
                // With source set to this, the command is read from the view's BindingContext
                // rather than the item, while the next line passes the item itself as the
                // parameter.
                orderButton.SetBinding(SfButton.CommandProperty, new Binding("BindingContext.TableInUseSelectOrderCommand", source: this));
                orderButton.SetBinding(SfButton.CommandParameterProperty, new Binding("."));

                var contentGrid = new Grid();
                // The star widths split the space 1.5 to 1, so on a 200-unit-wide button the
                // ticket column gets 120 and the total column gets 80.
                contentGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1.5, GridUnitType.Star) });
                contentGrid.ColumnDefinitions.Add(new ColumnDefinition());

                // The ticket is right-aligned and the total left-aligned, so the two texts meet at
                // the column boundary.
                var ticketLabel = new Label
                {
                    FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                    HorizontalTextAlignment = TextAlignment.End,
                    TextColor = Color.White,
                    VerticalTextAlignment = TextAlignment.Center
                };
                // Joins the view's TT_ORDER text, a fixed " #" and the item's Order.TicketId
                // through CombineStringsConverter.
                ticketLabel.SetBinding(Label.TextProperty, new MultiBinding
                {
                    Converter = (IMultiValueConverter)GetStaticResource("CombineStringsConverter"),
                    Bindings =
                    {
                        new Binding("BindingContext.TT_ORDER", source: this),
                        new Binding(".", source: " #"),
                        new Binding("Order.TicketId")
                    }
                });
                contentGrid.Children.Add(ticketLabel);

                var totalLabel = new Label
                {
                    FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                    HorizontalTextAlignment = TextAlignment.Start,
                    TextColor = Color.White,
                    VerticalTextAlignment = TextAlignment.Center
                };
                Grid.SetColumn(totalLabel, 1);
                // Order.OrderTotal is shown through CurrencyConverter.
                totalLabel.SetBinding(Label.TextProperty, new Binding("Order.OrderTotal", converter: (IValueConverter)GetStaticResource("CurrencyConverter")));
                contentGrid.Children.Add(totalLabel);

                orderButton.Content = contentGrid;

                var templateGrid = new Grid();
                templateGrid.Children.Add(orderButton);
                return templateGrid;
            });
        }

        //Looks up a resource in the view first, then in the application
        private object GetStaticResource(string key)
        {
            // If the view has no resources or lacks the key, the application dictionary is used,
            // and its indexer throws when the key is missing there too.
            if (Resources != null && Resources.TryGetValue(key, out var value))
                return value;
            return Application.Current.Resources[key];
        }
    }
}
