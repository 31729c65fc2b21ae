/*
 * Builds two data templates for a cancel-order confirmation: a bold header and a white body, each
 * a padded stack around one word-wrapping label bound to view model text.
 */
using NormeVia.ViewModels.OrderEntry;
using System.Runtime.CompilerServices;
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry
{
    public partial class ButtonsView : ContentView
    {
        /// <summary>
        /// Expression-bodied, so every read returns a new DataTemplate.
        /// </summary>
        private DataTemplate CancelOrderHeaderTemplate => new DataTemplate(() =>
        {
            var label = new Label
            {
                FontAttributes = FontAttributes.Bold,
                FontSize = 12,
                LineBreakMode = LineBreakMode.WordWrap,
                TextColor = Color.DimGray
            };
            // The path is only a property name, resolved against the label's inherited binding
            // context.
            label.SetBinding(Label.TextProperty, nameof(OrderEntryViewModel.TT_CANCELORDERCONFIRMATION));

            return new StackLayout
            {
                Padding = new Thickness(20, 10, 0, 0),
                Children = { label }
            };
        });

        private DataTemplate CancelOrderContentTemplate => new DataTemplate(() =>
        {
            var label = new Label
            {
                BackgroundColor = Color.White,
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                LineBreakMode = LineBreakMode.WordWrap,
                TextColor = Color.Gray
            };
            label.SetBinding(Label.TextProperty, nameof(OrderEntryViewModel.TT_CANCELORDERCONFIRMATIONTEXT));

            // The white background is repeated here so the padding area matches the label.
            return new StackLayout
            {
                Padding = new Thickness(20, 10, 5, 5),
                BackgroundColor = Color.White,
                Children = { label }
            };
        });
    }
}
