/*
 * Supplies the page with a data template for recalled orders. Each item shows a colored status
 * header above lines for server, order, start time and extra info, all filled by bindings to the
 * item's order record.
 */
using LormeTia;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    public partial class OrdersListPage_Phone : ContentPage
    {
        #region Order Recall Item Layout

        /// <summary>
        /// Builds the layout of one recalled order, bound to its order record.
        /// </summary>
        DataTemplate CreateOrderRecallItemTemplate()
        {
            // The factory runs once per displayed item, so each item gets its own views; a view
            // can have only one parent, so views must never be shared across calls.
            return new DataTemplate(() =>
            {
                var headerStatus = new Label { FontAttributes = FontAttributes.Bold };
                // The binding paths come from nameof, so renaming an order property updates them
                // too; they resolve against each item's binding context, and a path that doesn't
                // match leaves the label empty without throwing.
                headerStatus.SetBinding(Label.TextProperty, nameof(OrderRecallList.HeaderStatusText));
                headerStatus.SetBinding(Label.TextColorProperty, nameof(OrderRecallList.HeaderStatusForeground));

                // EndAndExpand pushes the caption to the right edge of the horizontal header.
                var headerCaption = new Label { HorizontalOptions = LayoutOptions.EndAndExpand };
                headerCaption.SetBinding(Label.TextProperty, nameof(OrderRecallList.HeaderCaption));
                headerCaption.SetBinding(Label.TextColorProperty, nameof(OrderRecallList.HeaderStatusForeground));

                var header = new StackLayout
                {
                    Orientation = StackOrientation.Horizontal,
                    Padding = new Thickness(8, 4),
                    Children = { headerStatus, headerCaption }
                };
                // The header background and both header labels' text color follow the status
                // bindings, so a status change recolors the whole strip.
                header.SetBinding(VisualElement.BackgroundColorProperty, nameof(OrderRecallList.HeaderStatusBackground));

                var serverName = new Label();
                serverName.SetBinding(Label.TextProperty, nameof(OrderRecallList.ServerName));

                var orderInfo = new Label();
                orderInfo.SetBinding(Label.TextProperty, nameof(OrderRecallList.OrderInfoRow1Column1));

                var timeStarted = new Label();
                timeStarted.SetBinding(Label.TextProperty, nameof(OrderRecallList.TimeStarted));

                var additionalInfo = new Label();
                additionalInfo.SetBinding(Label.TextProperty, nameof(OrderRecallList.AdditionalInfo));

                var itemView = new StackLayout
                {
                    Spacing = 2,
                    Children =
                    {
                        header,
                        new StackLayout
                        {
                            Padding = new Thickness(8, 4),
                            Children = { serverName, orderInfo, timeStarted, additionalInfo }
                        }
                    }
                };
                // ClassId carries the order id on the item's root view.
                itemView.SetBinding(Element.ClassIdProperty, nameof(OrderRecallList.OrderId));

                return new ViewCell { View = itemView }.View;
            });
        }

        #endregion
    }
}
