/*
 * Builds one row of the phone orders list in code and binds it to that row's order item.
 * LoadDataTemplate first looks through parentValues for an element named "ordersListPage".
 * Bindings that need the page's view model go through that element's BindingContext, while the
 * other bindings read the row's own binding context. FindStaticResource looks up the opacity
 * converter by walking the same parentValues and then the application resources. parentValues must
 * therefore be set before LoadDataTemplate runs.
 */
using System.Linq;
using Xamarin.Forms;
using Xamarin.Forms.Internals;

namespace LanviVel.Views.OrdersList
{
    public partial class OrdersListPage_Phone : ContentPage
    {
        private sealed partial class OrdersListItemTemplate
        {
            /// <summary>The page that owns the list.</summary>
            internal OrdersListPage_Phone root;

            /// <summary>The template and the views around the list that it is used in, nearest first.</summary>
            internal object[] parentValues;

            /// <summary>
            /// Each call creates a new, separate set of views and returns the outer grid, so rows
            /// share no view instances.
            /// </summary>
            internal object LoadDataTemplate()
            {
                // parentValues is ordered nearest first, so the closest element that can resolve
                // the name wins. If no element resolves it, ordersListPage stays null and becomes
                // the source of the page-level bindings below.
                object ordersListPage = parentValues.OfType<Element>()
                    .Select(element => element.FindByName("ordersListPage"))
                    .FirstOrDefault(found => found != null);

                var rootGrid = new Grid();
                var contentGrid = new Grid();
                var headerFrame = new Frame();
                var headerGrid = new Grid();
                var headerStatusLabel = new Label();
                var headerCaptionLabel = new Label();
                var detailsGrid = new Grid();
                var markerGrid = new Grid();
                var serverNameLabel = new Label();
                var orderInfoLabel = new Label();
                var timeStartedLabel = new Label();
                var additionalInfoLabel = new Label();

                // Each row gets its own name scope on rootGrid, so every row's header frame can be
                // registered under the same name without clashing with other rows.
                var nameScope = new NameScope();
                NameScope.SetNameScope(rootGrid, nameScope);
                ((INameScope)nameScope).RegisterName("bdHeader", headerFrame);
                // StyleId is filled in with the registered name only when nothing has set it
                // already.
                if (headerFrame.StyleId == null)
                {
                    headerFrame.StyleId = "bdHeader";
                }

                // The cast turns a missing resource (null) into a null converter. A value that is
                // not an IMultiValueConverter throws InvalidCastException here.
                var opacityBinding = new MultiBinding
                {
                    Converter = (IMultiValueConverter)FindStaticResource("RecallOrderOpacityConverter")
                };
                // The converter receives values in the order the bindings are added: the row's
                // OrderId first, then the page's ActiveOrderId, so these two lines must stay in
                // this order.
                opacityBinding.Bindings.Add(new Binding("OrderId"));
                opacityBinding.Bindings.Add(new Binding("BindingContext.ActiveOrderId", source: ordersListPage));
                rootGrid.SetBinding(VisualElement.OpacityProperty, opacityBinding);

                var tapGesture = new TapGestureRecognizer();
                // Tapping anywhere on the row runs the page view model's command and passes the
                // row's OrderId as the parameter.
                tapGesture.SetBinding(TapGestureRecognizer.CommandProperty, new Binding("BindingContext.ShowOrderActionsCommand", source: ordersListPage));
                tapGesture.SetBinding(TapGestureRecognizer.CommandParameterProperty, new Binding("OrderId"));
                rootGrid.GestureRecognizers.Add(tapGesture);

                // The header row is fixed at 45 units, and the second row, a default star row,
                // takes the remaining height.
                contentGrid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(45) });
                contentGrid.RowDefinitions.Add(new RowDefinition());

                headerFrame.Margin = new Thickness(5);
                headerFrame.Padding = new Thickness(10, 5);
                headerFrame.SetBinding(VisualElement.BackgroundColorProperty, new Binding("HeaderStatusBackground"));
                headerFrame.CornerRadius = 5f;
                headerFrame.HorizontalOptions = LayoutOptions.Fill;
                headerFrame.VerticalOptions = LayoutOptions.Fill;

                headerGrid.ColumnDefinitions.Add(new ColumnDefinition());
                // Widths of 1* and 2* give the caption two thirds of the header, so for example
                // 300 units split into 100 for the status and 200 for the caption.
                headerGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(2, GridUnitType.Star) });

                headerStatusLabel.FontAttributes = FontAttributes.Bold;
                headerStatusLabel.FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label));
                headerStatusLabel.HorizontalTextAlignment = TextAlignment.Start;
                headerStatusLabel.SetBinding(Label.TextProperty, new Binding("HeaderStatusText"));
                headerStatusLabel.SetBinding(Label.TextColorProperty, new Binding("HeaderStatusForeground"));
                headerStatusLabel.VerticalTextAlignment = TextAlignment.Center;
                headerGrid.Children.Add(headerStatusLabel);

                Grid.SetColumn(headerCaptionLabel, 1);
                headerCaptionLabel.FontAttributes = FontAttributes.Bold;
                headerCaptionLabel.FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label));
                headerCaptionLabel.HorizontalTextAlignment = TextAlignment.Start;
                headerCaptionLabel.SetBinding(Label.TextProperty, new Binding("HeaderCaption"));
                headerCaptionLabel.SetBinding(Label.TextColorProperty, new Binding("HeaderStatusForeground"));
                headerCaptionLabel.VerticalTextAlignment = TextAlignment.Center;
                headerGrid.Children.Add(headerCaptionLabel);

                headerFrame.Content = headerGrid;
                contentGrid.Children.Add(headerFrame);

                Grid.SetRow(detailsGrid, 1);
                detailsGrid.RowDefinitions.Add(new RowDefinition());
                detailsGrid.RowDefinitions.Add(new RowDefinition());
                // The first column has zero width, so markerGrid in column 0 takes no horizontal
                // space. The two label columns, both 1*, split the width equally.
                detailsGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(0) });
                detailsGrid.ColumnDefinitions.Add(new ColumnDefinition());
                detailsGrid.ColumnDefinitions.Add(new ColumnDefinition());

                Grid.SetRow(markerGrid, 0);
                // The marker spans both detail rows.
                Grid.SetRowSpan(markerGrid, 2);
                Grid.SetColumn(markerGrid, 0);
                markerGrid.RowDefinitions.Add(new RowDefinition());
                markerGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
                detailsGrid.Children.Add(markerGrid);

                Grid.SetRow(serverNameLabel, 0);
                Grid.SetColumn(serverNameLabel, 1);
                serverNameLabel.FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label));
                serverNameLabel.HorizontalTextAlignment = TextAlignment.Start;
                serverNameLabel.SetBinding(Label.TextProperty, new Binding("ServerName"));
                // Detail text is fixed to white, unlike the header labels, which bind their colour
                // to HeaderStatusForeground.
                serverNameLabel.TextColor = Color.White;
                serverNameLabel.VerticalOptions = LayoutOptions.Center;
                detailsGrid.Children.Add(serverNameLabel);

                Grid.SetRow(orderInfoLabel, 0);
                Grid.SetColumn(orderInfoLabel, 2);
                orderInfoLabel.FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label));
                orderInfoLabel.HorizontalTextAlignment = TextAlignment.Start;
                orderInfoLabel.SetBinding(Label.TextProperty, new Binding("OrderInfoRow1Column1"));
                orderInfoLabel.TextColor = Color.White;
                orderInfoLabel.VerticalOptions = LayoutOptions.Center;
                detailsGrid.Children.Add(orderInfoLabel);

                Grid.SetRow(timeStartedLabel, 1);
                Grid.SetColumn(timeStartedLabel, 1);
                timeStartedLabel.FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label));
                timeStartedLabel.HorizontalTextAlignment = TextAlignment.Start;
                // The lower-row labels do not wrap, so long text cannot make the second line
                // taller.
                timeStartedLabel.LineBreakMode = LineBreakMode.NoWrap;
                timeStartedLabel.SetBinding(Label.TextProperty, new Binding("TimeStarted"));
                timeStartedLabel.TextColor = Color.White;
                timeStartedLabel.VerticalOptions = LayoutOptions.Center;
                detailsGrid.Children.Add(timeStartedLabel);

                Grid.SetRow(additionalInfoLabel, 1);
                Grid.SetColumn(additionalInfoLabel, 2);
                additionalInfoLabel.FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label));
                additionalInfoLabel.HorizontalTextAlignment = TextAlignment.Start;
                additionalInfoLabel.LineBreakMode = LineBreakMode.NoWrap;
                additionalInfoLabel.SetBinding(Label.TextProperty, new Binding("AdditionalInfo"));
                additionalInfoLabel.TextColor = Color.White;
                additionalInfoLabel.VerticalOptions = LayoutOptions.Center;
                detailsGrid.Children.Add(additionalInfoLabel);

                // The details go into contentGrid's second row, below the header, and contentGrid
                // becomes rootGrid's only child, which carries the opacity binding and the tap
                // handler.
                contentGrid.Children.Add(detailsGrid);
                rootGrid.Children.Add(contentGrid);
                return rootGrid;
            }

            /// <summary>
            /// The first match wins, checking the nearest VisualElement in parentValues first and
            /// falling back to application resources. Non-VisualElement entries are skipped.
            /// </summary>
            private object FindStaticResource(string key)
            {
                foreach (var element in parentValues.OfType<VisualElement>())
                {
                    // Elements whose Resources is null are skipped instead of throwing.
                    if (element.Resources != null && element.Resources.TryGetValue(key, out object value))
                    {
                        return value;
                    }
                }

                object applicationValue = null;
                // If Application.Current or its Resources is null, TryGetValue is never called, so
                // a key found nowhere returns null.
                Application.Current?.Resources?.TryGetValue(key, out applicationValue);
                return applicationValue;
            }
        }
    }
}
