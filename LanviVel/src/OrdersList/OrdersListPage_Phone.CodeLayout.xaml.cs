/*
 * Builds the phone orders list in code: five command buttons, a name filter, a count header, the
 * order rows and bottom buttons, then registers names so each row can find the page.
 */
using Syncfusion.XForms.Buttons;
using Syncfusion.XForms.TextInputLayout;

using Xamarin.Forms;
using Xamarin.Forms.Internals;

namespace LanviVel.Views.OrdersList
{
    public partial class OrdersListPage_Phone
    {
        /// <summary>
        /// These fields are set only at the end of InitializeComponent, after name registration.
        /// </summary>
        private OrdersListPage_Phone ordersListPage;
        private Grid grdTopButtons;
        private VoidOrderPage_Phone VoidOrder;
        private OrdersListTransfer_Phone OrdersListTransfer;
        private PrintOrderView_Phone PrintOrder;
        private VoidOrderErrorPage_Phone VoidOrderError;

        /// <summary>
        /// Builds the page in code; later overlays stack above earlier ones in rows 1-3.
        /// </summary>
        private void InitializeComponent()
        {
            const string fontAwesomeRegular = "fa-regular-400.ttf#Font Awesome 5 Pro Regular";

            object FindStaticResource(string key)
            {
                if (Resources.TryGetValue(key, out object value))
                {
                    return value;
                }

                return Application.Current.Resources[key];
            }

            Label CreateIconLabel(string glyph, double fontSize, string visibilityPath = null, string converterKey = null)
            {
                Label label = new Label
                {
                    Margin = new Thickness(0, 5, 0, 0),
                    FontFamily = fontAwesomeRegular,
                    FontSize = fontSize,
                    HorizontalTextAlignment = TextAlignment.Center,
                    Text = glyph,
                    TextColor = Color.White,
                    VerticalTextAlignment = TextAlignment.Center
                };

                if (visibilityPath != null)
                {
                    label.SetBinding(VisualElement.IsVisibleProperty, new Binding(visibilityPath, converter: (IValueConverter)FindStaticResource(converterKey)));
                }

                return label;
            }

            Label CreateCaptionLabel(string textPath)
            {
                Label label = new Label
                {
                    Margin = new Thickness(0, 0, 0, 5),
                    FontSize = 10,
                    HorizontalTextAlignment = TextAlignment.Center,
                    TextColor = Color.White,
                    VerticalTextAlignment = TextAlignment.Center
                };
                Grid.SetRow(label, 1);
                label.SetBinding(Label.TextProperty, textPath);
                return label;
            }

            Grid CreateButtonContent(params View[] children)
            {
                Grid grid = new Grid();
                grid.RowDefinitions.Add(new RowDefinition());
                grid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });

                foreach (View child in children)
                {
                    grid.Children.Add(child);
                }

                return grid;
            }

            SfButton CreateTopButton(int column, string commandPath, Grid content)
            {
                SfButton button = new SfButton
                {
                    BorderColor = Color.White,
                    BorderWidth = 1,
                    CornerRadius = new Thickness(10),
                    Content = content
                };
                Grid.SetColumn(button, column);
                button.SetBinding(SfButton.CommandProperty, commandPath);
                return button;
            }

            SfButton CreateToggleButton(int column, string commandPath, string enabledPath, string indexPath, Grid content)
            {
                SfButton button = CreateTopButton(column, commandPath, content);
                button.SetBinding(VisualElement.IsEnabledProperty, enabledPath);
                button.SetBinding(SfButton.BackgroundColorProperty, new MultiBinding
                {
                    Converter = (IMultiValueConverter)FindStaticResource("TwoValueEqualityMultiButtonColorConverter"),
                    Bindings =
                    {
                        new Binding(indexPath),
                        new Binding(".", source: "1"),
                        new Binding("AppTheme.AppThemeLight"),
                        new Binding("AppTheme.AppThemeDark")
                    }
                });
                return button;
            }

            SfButton CreateActionButton(int column, string commandPath, Grid content)
            {
                SfButton button = CreateTopButton(column, commandPath, content);
                button.SetBinding(SfButton.BackgroundColorProperty, "AppTheme.AppThemeDark");
                button.HorizontalTextAlignment = TextAlignment.Center;
                return button;
            }

            void AddOverlay(Grid grid, View view, string visiblePath)
            {
                Grid.SetRow(view, 1);
                Grid.SetRowSpan(view, 3);
                view.SetBinding(VisualElement.IsVisibleProperty, visiblePath);
                grid.Children.Add(view);
            }

            void RegisterElementName(INameScope scope, string name, Element element)
            {
                scope.RegisterName(name, element);
                if (element.StyleId == null)
                {
                    element.StyleId = name;
                }
            }

            this.SetBinding(Page.TitleProperty, "TT_ORDERS");
            this.SetBinding(VisualElement.BackgroundColorProperty, "AppTheme.AppThemeDark");

            LabelStyle hintLabelStyle = new LabelStyle
            {
                FontAttributes = FontAttributes.Bold,
                FontSize = 10
            };
            Resources.Add("HintLabelStyle", hintLabelStyle);

            Grid mainGrid = new Grid { Margin = new Thickness(10) };
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(75) });
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });
            mainGrid.RowDefinitions.Add(new RowDefinition());
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });

            Grid topButtonsGrid = new Grid { Margin = new Thickness(0, 0, 5, 0) };
            for (int column = 0; column < 5; column++)
            {
                topButtonsGrid.ColumnDefinitions.Add(new ColumnDefinition());
            }

            topButtonsGrid.Children.Add(CreateToggleButton(0, "MyOrdersCommand", "CurrentUser.CurrentPermission.AllowCrossEdit", "MyOrdersCommandIndex",
                CreateButtonContent(
                    CreateIconLabel("\uF406", 20, "MyOrdersCommandIndex", "IntToBooleanNotConverter"),
                    CreateIconLabel("\uF0C0", 20, "MyOrdersCommandIndex", "IntToBooleanConverter"),
                    CreateCaptionLabel("MyOrdersButtonText"))));

            SfButton allOrdersButton = CreateToggleButton(1, "OrdersOpenAllCommand", "CurrentUser.CurrentPermission.DisplaySettledOrders", "OrdersOpenAllCommandIndex",
                CreateButtonContent(
                    CreateIconLabel("\uF0C8", 20, "OrdersOpenAllCommandIndex", "IntToBooleanNotConverter"),
                    CreateIconLabel("\uF14A", 20, "OrdersOpenAllCommandIndex", "IntToBooleanConverter"),
                    CreateCaptionLabel("OrdersOpenAllButtonText")));
            allOrdersButton.Text = "All";
            topButtonsGrid.Children.Add(allOrdersButton);

            topButtonsGrid.Children.Add(CreateActionButton(2, "OrderLookupCommand",
                CreateButtonContent(
                    CreateIconLabel("\uF543", 18),
                    CreateCaptionLabel("TT_LOOKUP"))));

            topButtonsGrid.Children.Add(CreateActionButton(3, "SortOrderCommand",
                CreateButtonContent(
                    CreateIconLabel("\uF886", 18, "SortOrderButtonIndex", "IntToBooleanConverter"),
                    CreateIconLabel("\uF162", 18, "SortOrderButtonIndex", "IntToBooleanNotConverter"),
                    CreateCaptionLabel("TT_SORT"))));

            topButtonsGrid.Children.Add(CreateActionButton(4, "OrderTypesRefreshCommand",
                CreateButtonContent(
                    CreateIconLabel("\uF079", 18),
                    CreateCaptionLabel("TT_REFRESH"))));

            mainGrid.Children.Add(topButtonsGrid);

            Entry filterEntry = new Entry
            {
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Entry)),
                TextColor = Color.White
            };
            filterEntry.SetBinding(Entry.TextProperty, "FilterMobile", BindingMode.TwoWay);

            SfTextInputLayout searchInputLayout = new SfTextInputLayout
            {
                ContainerType = ContainerType.Filled,
                FocusedColor = Color.Yellow,
                HintLabelStyle = hintLabelStyle,
                UnfocusedColor = Color.White,
                VerticalOptions = LayoutOptions.EndAndExpand,
                InputView = filterEntry
            };
            Grid.SetRow(searchInputLayout, 1);
            searchInputLayout.SetBinding(SfTextInputLayout.HintProperty, "TT_SEARCHBYNAME");
            mainGrid.Children.Add(searchInputLayout);

            Label headerLabel = new Label
            {
                FontAttributes = FontAttributes.Bold,
                FontSize = 10,
                HorizontalTextAlignment = TextAlignment.Center,
                TextColor = Color.LightGray,
                VerticalOptions = LayoutOptions.Center,
                VerticalTextAlignment = TextAlignment.Start
            };
            headerLabel.SetBinding(Label.TextProperty, new MultiBinding
            {
                Converter = (IMultiValueConverter)FindStaticResource("CombineStringsConverter"),
                Bindings =
                {
                    new Binding("ControlHeaderOrderCountCaption"),
                    new Binding("ControlHeaderCaption")
                }
            });

            Frame headerFrame = new Frame
            {
                Margin = new Thickness(5, 0),
                Padding = new Thickness(0),
                CornerRadius = 7,
                HeightRequest = 30,
                HorizontalOptions = LayoutOptions.FillAndExpand,
                VerticalOptions = LayoutOptions.FillAndExpand,
                Content = headerLabel
            };
            Grid.SetRow(headerFrame, 2);
            headerFrame.SetBinding(VisualElement.BackgroundColorProperty, "AppTheme.AppThemeLight");
            mainGrid.Children.Add(headerFrame);

            CollectionView ordersCollectionView = new CollectionView
            {
                Margin = new Thickness(0, 0, 0, 5),
                ItemsLayout = new LinearItemsLayout(ItemsLayoutOrientation.Vertical) { ItemSpacing = 10 }
            };
            Grid.SetRow(ordersCollectionView, 3);
            ordersCollectionView.SetBinding(ItemsView.ItemsSourceProperty, "OrdersListFiltered", BindingMode.OneWay);

            OrdersListItemTemplate itemTemplateLoader = new OrdersListItemTemplate { root = this };
            DataTemplate orderItemTemplate = new DataTemplate(itemTemplateLoader.LoadDataTemplate);
            itemTemplateLoader.parentValues = new object[] { orderItemTemplate, ordersCollectionView, mainGrid, this };
            ordersCollectionView.ItemTemplate = orderItemTemplate;
            mainGrid.Children.Add(ordersCollectionView);

            OrdersListButtonsView_Phone ordersListButtonsView = new OrdersListButtonsView_Phone();
            Grid.SetRow(ordersListButtonsView, 4);
            mainGrid.Children.Add(ordersListButtonsView);

            VoidOrderPage_Phone voidOrderView = new VoidOrderPage_Phone { Margin = new Thickness(0, 5, 2, 0) };
            AddOverlay(mainGrid, voidOrderView, "VoidConfirmationVisible");

            OrdersListTransfer_Phone ordersListTransferView = new OrdersListTransfer_Phone { Margin = new Thickness(0, 5, 2, 0) };
            AddOverlay(mainGrid, ordersListTransferView, "TransferConfirmationVisible");

            PrintOrderView_Phone printOrderView = new PrintOrderView_Phone { Margin = new Thickness(0, 5) };
            AddOverlay(mainGrid, printOrderView, "PrintConfirmationVisible");

            VoidOrderErrorPage_Phone voidOrderErrorView = new VoidOrderErrorPage_Phone { Margin = new Thickness(0, 5) };
            AddOverlay(mainGrid, voidOrderErrorView, "StatusMessageVisible");

            OrdersListStatusView_Phone ordersListStatusView = new OrdersListStatusView_Phone { Margin = new Thickness(0, 5, 0, 0) };
            AddOverlay(mainGrid, ordersListStatusView, "StatusMessageVisible");

            INameScope nameScope = NameScope.GetNameScope(this) ?? new NameScope();
            NameScope.SetNameScope(this, nameScope);
            RegisterElementName(nameScope, "ordersListPage", this);
            RegisterElementName(nameScope, "grdTopButtons", topButtonsGrid);
            RegisterElementName(nameScope, "VoidOrder", voidOrderView);
            RegisterElementName(nameScope, "OrdersListTransfer", ordersListTransferView);
            RegisterElementName(nameScope, "PrintOrder", printOrderView);
            RegisterElementName(nameScope, "VoidOrderError", voidOrderErrorView);

            ordersListPage = this;
            grdTopButtons = topButtonsGrid;
            VoidOrder = voidOrderView;
            this.OrdersListTransfer = ordersListTransferView;
            PrintOrder = printOrderView;
            VoidOrderError = voidOrderErrorView;

            Content = mainGrid;
        }
    }
}
