/*
 * Builds an order summary page entirely in code and binds it to the OrderEntryViewModel taken from
 * the default CommunityToolkit service container. The constructor first builds the view tree. Its
 * bindings resolve once the view model becomes the BindingContext. It then keeps a typed reference
 * to that view model and passes its OrderTypes straight to the order-type list. The page stacks
 * four panels in one vertical scroll: a horizontal list of order types, two action buttons, an
 * editable order name, and a grid of order and customer details.
 */
using System;
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LanviVel.Views.OrderEntry;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrderInfoPage : ContentPage
    {
        /// <summary>
        /// The build steps run in a fixed order: the view tree must exist before SetViewModel,
        /// because InitView writes to the order-type list created while building it.
        /// </summary>
        public OrderInfoPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws when no OrderEntryViewModel is registered, so that
                // failure also ends in the catch below.
                BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
                // InitView reads the view model set just above, so this runs after it.
                SetViewModel();
            }
            catch (Exception ex)
            {
                // The exception is reported to App Center and not rethrown, so the caller still
                // gets a page even when its content or view model is missing.
                Crashes.TrackError(ex);
            }
        }

        void ScrollOrderTypeIntoView(OrderType orderType)
        {
        }

        /// <summary>
        /// Typed copy of BindingContext, set by SetViewModel; null when the context is some other
        /// type.
        /// </summary>
        OrderEntryViewModel _viewModel;
        OrderInfoPage orderInfoView;
        /// <summary>
        /// Created in CreateOrderTypesPanel and kept as a field so InitView can set its ItemsSource
        /// after the view tree exists.
        /// </summary>
        CollectionView cvOrderTypes;


        #region Layout
        /// <summary>
        /// Builds the whole view tree in code. Every binding here uses a path on the later
        /// BindingContext, such as the TT_ text keys and the AppTheme colours, so none of them
        /// resolves until the constructor assigns the view model. Panels are added top to bottom in
        /// display order.
        /// </summary>
        private void InitializeComponent()
        {
            orderInfoView = this;
            this.SetBinding(TitleProperty, "TT_ORDERSUMMARY");
            this.SetBinding(BackgroundColorProperty, "AppTheme.AppThemeDark");

            var pageLayout = new StackLayout { Margin = new Thickness(10) };
            Grid.SetRow(pageLayout, 1);
            pageLayout.Children.Add(CreateOrderTypesPanel());
            pageLayout.Children.Add(CreateActionButtonsPanel());
            pageLayout.Children.Add(CreateOrderNamePanel());
            pageLayout.Children.Add(CreateOrderDetailsPanel());

            var pageScroll = new ScrollView
            {
                VerticalScrollBarVisibility = ScrollBarVisibility.Always,
                Content = pageLayout
            };
            Grid.SetRow(pageScroll, 1);

            Content = pageScroll;
        }

        /// <summary>
        /// Returns a rounded, white-bordered panel with a rotated caption in a 55-unit column and
        /// the order-type list filling the rest.
        /// </summary>
        private View CreateOrderTypesPanel()
        {
            var orderTypeCaption = CreateSideCaption("TT_ORDERTYPE");

            cvOrderTypes = new CollectionView
            {
                Margin = new Thickness(5),
                HeightRequest = 80,
                ItemsLayout = new GridItemsLayout(ItemsLayoutOrientation.Horizontal)
                {
                    HorizontalItemSpacing = 20,
                    Span = 1,
                    VerticalItemSpacing = 20
                },
                ItemTemplate = new DataTemplate(new OrderTypeButtonTemplate { parentValues = new object[] { this }, root = this }.LoadDataTemplate)
            };
            cvOrderTypes.SetBinding(VisualElement.BackgroundColorProperty, "AppTheme.AppThemeDark");
            // Items come from OrderTypes on the binding context; InitView also assigns the same
            // view model collection directly.
            cvOrderTypes.SetBinding(ItemsView.ItemsSourceProperty, new Binding("OrderTypes", BindingMode.OneWay));
            // The caption gets no column, so it stays in column 0 beside the list.
            Grid.SetColumn(cvOrderTypes, 1);

            var orderTypesGrid = new Grid
            {
                ColumnDefinitions =
                {
                    new ColumnDefinition { Width = 55 },
                    new ColumnDefinition()
                }
            };
            orderTypesGrid.Children.Add(orderTypeCaption);
            orderTypesGrid.Children.Add(cvOrderTypes);

            return new SfBorder
            {
                Padding = new Thickness(0),
                BackgroundColor = Color.Transparent,
                BorderColor = Color.White,
                BorderWidth = 1,
                CornerRadius = new Thickness(12),
                Content = orderTypesGrid
            };
        }

        /// <summary>
        /// Returns two action buttons in a horizontal scroll inside an 80-unit frame, so buttons
        /// 120 and 140 wide plus margins can scroll sideways on narrow screens.
        /// </summary>
        private View CreateActionButtonsPanel()
        {
            var changeTableButton = CreateActionButton("\uF543", "TT_CHANGETABLE", "CHANGETABLE", 120);
            // The change-table button shows only while ChangeSeatingChartButtonEnabled on the
            // current order is true.
            changeTableButton.SetBinding(VisualElement.IsVisibleProperty, "CurrentOrderInfo.ChangeSeatingChartButtonEnabled");

            var editCustomerButton = CreateActionButton("\uF4FF", "TT_EDITCUSTOMER", "EDITCUSTOMER", 140);
            editCustomerButton.Padding = new Thickness(5);

            var buttonsLayout = new StackLayout { Orientation = StackOrientation.Horizontal };
            buttonsLayout.Children.Add(changeTableButton);
            buttonsLayout.Children.Add(editCustomerButton);

            return new Frame
            {
                Margin = new Thickness(0, 10),
                Padding = new Thickness(0),
                BackgroundColor = Color.Transparent,
                HeightRequest = 80,
                Content = new ScrollView
                {
                    Orientation = ScrollOrientation.Horizontal,
                    Content = buttonsLayout
                }
            };
        }

        /// <summary>
        /// Builds a tile button with an icon glyph in the star row above a caption row sized to its
        /// text. Both action buttons bind the same GuestCheckButtonCommand and differ only by
        /// commandParameter, e.g. "CHANGETABLE" versus "EDITCUSTOMER".
        /// </summary>
        private SfButton CreateActionButton(string icon, string captionPath, string commandParameter, double width)
        {
            var iconLabel = new Label
            {
                FontFamily = (string)Application.Current.Resources["FontAwesomeThin"],
                FontSize = 36,
                HorizontalTextAlignment = TextAlignment.Center,
                Text = icon,
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };
            Grid.SetRow(iconLabel, 0);

            var captionLabel = new Label
            {
                Margin = new Thickness(0, 0, 0, 5),
                FontAttributes = FontAttributes.Bold,
                HorizontalTextAlignment = TextAlignment.Center,
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };
            // The caption text comes from the binding path passed in, e.g. "TT_CHANGETABLE", not
            // from a literal.
            captionLabel.SetBinding(Label.TextProperty, captionPath);
            Grid.SetRow(captionLabel, 1);

            var buttonContent = new Grid
            {
                RowDefinitions =
                {
                    new RowDefinition(),
                    new RowDefinition { Height = GridLength.Auto }
                }
            };
            buttonContent.Children.Add(iconLabel);
            buttonContent.Children.Add(captionLabel);

            var button = new SfButton
            {
                Margin = new Thickness(0, 0, 10, 0),
                BorderColor = Color.White,
                BorderThickness = new Thickness(1),
                CommandParameter = commandParameter,
                CornerRadius = new Thickness(12),
                WidthRequest = width,
                Content = buttonContent
            };
            button.SetBinding(SfButton.BackgroundColorProperty, "AppTheme.AppThemeDark");
            // OneTime reads the command when the context is applied and ignores later change
            // notifications for GuestCheckButtonCommand.
            button.SetBinding(SfButton.CommandProperty, new Binding("GuestCheckButtonCommand", BindingMode.OneTime));
            return button;
        }

        /// <summary>
        /// Returns the order-name row: a rotated caption, an entry for the customer name, and a
        /// 75-unit update button.
        /// </summary>
        private View CreateOrderNamePanel()
        {
            var orderNameCaption = CreateSideCaption("TT_ORDERNAME");

            var customerNameEntry = new Entry
            {
                IsSpellCheckEnabled = false,
                TextColor = Color.White
            };
            // The two-way binding writes typed text back to CurrentOrderInfo.CustomerName; typing
            // alone does not run the update command.
            customerNameEntry.SetBinding(Entry.TextProperty, new Binding("CurrentOrderInfo.CustomerName", BindingMode.TwoWay) { UpdateSourceEventName = "PropertyChanged" });
            Grid.SetColumn(customerNameEntry, 1);

            var updateIcon = new Label
            {
                FontAttributes = FontAttributes.Bold,
                FontFamily = "fa-regular-400.ttf#Font Awesome 5 Pro Regular",
                FontSize = 24,
                HorizontalTextAlignment = TextAlignment.Center,
                Text = "\uF054",
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };

            var updateButton = new SfButton
            {
                Margin = new Thickness(5),
                CornerRadius = new Thickness(8),
                Content = updateIcon
            };
            updateButton.SetBinding(SfButton.BackgroundColorProperty, "AppTheme.AppThemeLight");
            // No CommandParameter is set, so UpdateCustomerNameCommand gets no value from the
            // button.
            updateButton.SetBinding(SfButton.CommandProperty, "UpdateCustomerNameCommand");
            Grid.SetColumn(updateButton, 2);

            var orderNameGrid = new Grid
            {
                ColumnDefinitions =
                {
                    new ColumnDefinition { Width = 55 },
                    new ColumnDefinition(),
                    new ColumnDefinition { Width = 75 }
                }
            };
            orderNameGrid.Children.Add(orderNameCaption);
            orderNameGrid.Children.Add(customerNameEntry);
            orderNameGrid.Children.Add(updateButton);

            return new SfBorder
            {
                Padding = new Thickness(5),
                BackgroundColor = Color.Transparent,
                BorderColor = Color.White,
                BorderWidth = 1,
                CornerRadius = new Thickness(12),
                HeightRequest = 80,
                Content = orderNameGrid
            };
        }

        /// <summary>
        /// Returns a vertically scrolling grid with captions in column 1, values in column 2, and
        /// 50-unit side columns as margins.
        /// </summary>
        private View CreateOrderDetailsPanel()
        {
            // These four star rows become rows 0 to 3; the six rows added next become rows 4 to 9.
            var detailsGrid = new Grid
            {
                Margin = new Thickness(0, 20, 0, 0),
                RowDefinitions =
                {
                    new RowDefinition(),
                    new RowDefinition(),
                    new RowDefinition(),
                    new RowDefinition()
                },
                ColumnDefinitions =
                {
                    new ColumnDefinition { Width = 50 },
                    new ColumnDefinition(),
                    new ColumnDefinition(),
                    new ColumnDefinition { Width = 50 }
                }
            };
            // The StringLengthToGridLengthStar converter sets each of rows 4 to 9 from the text
            // shown in it. Row 4 uses the table text and row 5, the header, uses the customer
            // name. Rows 6 to 9 use the customer name, phone, street and notes.
            detailsGrid.RowDefinitions.Add(CreateTextLengthRow("CurrentOrderInfo.SeatingChartText"));
            detailsGrid.RowDefinitions.Add(CreateTextLengthRow("CurrentOrderInfo.Customer.FullNameText"));
            detailsGrid.RowDefinitions.Add(CreateTextLengthRow("CurrentOrderInfo.Customer.FullNameText"));
            detailsGrid.RowDefinitions.Add(CreateTextLengthRow("CurrentOrderInfo.Customer.PhoneNumberFormatted"));
            detailsGrid.RowDefinitions.Add(CreateTextLengthRow("CurrentOrderInfo.Customer.SelectedCustomerDetail.Street"));
            detailsGrid.RowDefinitions.Add(CreateTextLengthRow("CurrentOrderInfo.Customer.AdditionalNotes"));

            // Row indices must match the row definitions above; for example, TT_TABLE sits in row
            // 4, which is sized by SeatingChartText.
            AddDetailRow(detailsGrid, 0, "TT_ORDERTYPE", "CurrentOrderInfo.OrderType.OrderType1");
            AddDetailRow(detailsGrid, 1, "TT_ORDERID", "CurrentOrderInfo.OrderIdText");
            AddDetailRow(detailsGrid, 2, "TT_SERVER", "CurrentUser.NameFirstLastInitial");
            AddDetailRow(detailsGrid, 3, "TT_TIMESTARTED", "CurrentOrderInfo.TimeDateStamp");
            AddDetailRow(detailsGrid, 4, "TT_TABLE", "CurrentOrderInfo.SeatingChartText");

            var customerHeaderLabel = new Label
            {
                FontAttributes = FontAttributes.Bold,
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                TextColor = Color.White
            };
            customerHeaderLabel.SetBinding(Label.TextProperty, "TT_CUSTOMERINFORMATION");

            var customerHeader = new SfBorder
            {
                Margin = new Thickness(0, 10, 0, 0),
                Padding = new Thickness(3),
                BackgroundColor = Color.DimGray,
                BorderWidth = 0,
                CornerRadius = new Thickness(8),
                Content = customerHeaderLabel
            };
            // The customer header spans columns 1 and 2 of row 5, between the order fields and the
            // customer fields.
            Grid.SetColumnSpan(customerHeader, 2);
            detailsGrid.Children.Add(customerHeader, 1, 5);

            AddDetailRow(detailsGrid, 6, "TT_CUSTOMER", "CurrentOrderInfo.Customer.FullNameText");
            AddDetailRow(detailsGrid, 7, "TT_PHONE", "CurrentOrderInfo.Customer.PhoneNumberFormatted");
            AddDetailRow(detailsGrid, 8, "TT_ADDRESS", "CurrentOrderInfo.Customer.SelectedCustomerDetail.Street");
            AddDetailRow(detailsGrid, 9, "TT_NOTES", "CurrentOrderInfo.Customer.AdditionalNotes");

            return new ScrollView
            {
                VerticalScrollBarVisibility = ScrollBarVisibility.Always,
                Content = detailsGrid
            };
        }

        /// <summary>
        /// Creates a row whose Height is bound to the text at path and run through the converter
        /// held in application resources.
        /// </summary>
        private RowDefinition CreateTextLengthRow(string path)
        {
            var row = new RowDefinition();
            row.SetBinding(RowDefinition.HeightProperty, new Binding(path, converter: (IValueConverter)Application.Current.Resources["StringLengthToGridLengthStar"]));
            return row;
        }

        /// <summary>
        /// Places a bound caption in column 1 and its bound value in column 2 of the given row.
        /// </summary>
        private void AddDetailRow(Grid grid, int row, string captionPath, string valuePath)
        {
            grid.Children.Add(CreateDetailLabel(captionPath), 1, row);
            grid.Children.Add(CreateDetailLabel(valuePath), 2, row);
        }

        /// <summary>
        /// Both caption and value labels use this; path may be a TT_ text key or a data path, since
        /// both resolve against the binding context.
        /// </summary>
        private Label CreateDetailLabel(string path)
        {
            var label = new Label
            {
                FontAttributes = FontAttributes.Bold,
                TextColor = Color.White
            };
            label.SetBinding(Label.TextProperty, path);
            return label;
        }

        /// <summary>
        /// Rotation 270 makes the caption read bottom to top, so it fits the narrow first column of
        /// the order-type and order-name panels.
        /// </summary>
        private Label CreateSideCaption(string path)
        {
            var label = new Label
            {
                BackgroundColor = Color.Transparent,
                FontAttributes = FontAttributes.Bold,
                HorizontalTextAlignment = TextAlignment.Center,
                LineBreakMode = LineBreakMode.WordWrap,
                Rotation = 270,
                TextColor = Color.White,
                VerticalOptions = LayoutOptions.Center
            };
            label.SetBinding(Label.TextProperty, path);
            return label;
        }
        #endregion

        #region Private Methods
        private void SetViewModel()
        {
            // The as-cast gives null when BindingContext is not an OrderEntryViewModel, and
            // InitView then leaves the OrderTypes binding in charge.
            _viewModel = BindingContext as OrderEntryViewModel;
            InitView();
        }

        private void InitView()
        {
            // The collection is assigned directly only when a typed view model exists.
            if (_viewModel != null)
                cvOrderTypes.ItemsSource = _viewModel.OrderTypes;
        }
        #endregion
    
    }
}
