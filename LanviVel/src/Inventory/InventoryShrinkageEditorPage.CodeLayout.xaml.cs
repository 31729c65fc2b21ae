/*
 * Builds the shrinkage editor layout in code: a quantity entry, reason picker, reset-to-zero
 * checkbox, save button and item details, all bound by path to the page's binding context. The
 * bindings are created before any context exists and resolve once the constructor assigns the view
 * model.
 */
using NormeVia.ViewModels;
using Syncfusion.XForms.Buttons;
using Syncfusion.XForms.ComboBox;
using Syncfusion.XForms.TextInputLayout;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia.ViewModels.Inventory;

namespace LanviVel.Views.Inventory
{
    public partial class InventoryShrinkageEditorPage : ContentPage
    {
        /// <summary>
        /// Assigned only inside InitializeComponent, so it stays null until that runs. It binds
        /// two-way to SelectedItem.ResetToZero.
        /// </summary>
        private SfCheckBox ckResetToZero;

        /// <summary>
        /// Every reason and unit control binds to the negation of ResetToZero, so checking the box
        /// disables quantity and reason entry.
        /// </summary>
        private void InitializeComponent()
        {
            IValueConverter booleanNotConverter = FindConverter("BooleanNotConverter");
            IValueConverter currencyConverter = FindConverter("CurrencyConverter");

            SetBinding(TitleProperty, new Binding("TT_INVENTORYSHRINKAGE"));

            var itemNameLabel = new Label
            {
                Margin = new Thickness(10),
                FontSize = Device.GetNamedSize(NamedSize.Medium, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center
            };
            Grid.SetColumnSpan(itemNameLabel, 3);
            itemNameLabel.SetBinding(Label.TextProperty, new Binding("SelectedItem.ItemName"));

            var instructionsLabel = new Label
            {
                Margin = new Thickness(10),
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                Text = "Enter the waste/loss quantity. This amount will be deducted from the quantity on hand."
            };
            Grid.SetColumnSpan(instructionsLabel, 3);

            var unitEntry = new Entry { Keyboard = Keyboard.Numeric };
            unitEntry.SetBinding(Entry.TextProperty,
                new Binding("SelectedItem.PhysicalCountUnit", BindingMode.TwoWay) { UpdateSourceEventName = "PropertyChanged" });

            var unitNameLabel = new Label { VerticalTextAlignment = TextAlignment.Center };
            Grid.SetColumn(unitNameLabel, 1);
            unitNameLabel.SetBinding(Label.TextProperty, new Binding("SelectedItem.PhysicalCountUnitName"));

            var unitGrid = new Grid
            {
                ColumnDefinitions =
                {
                    new ColumnDefinition { Width = new GridLength(2, GridUnitType.Star) },
                    new ColumnDefinition()
                }
            };
            unitGrid.Children.Add(unitEntry);
            unitGrid.Children.Add(unitNameLabel);

            var unitInputLayout = new SfTextInputLayout
            {
                ContainerType = ContainerType.Filled,
                FocusedColor = Color.DimGray,
                Hint = "Unit",
                ShowHelperText = true,
                UnfocusedColor = Color.Gray
            };
            unitInputLayout.SetBinding(SfTextInputLayout.IsEnabledProperty,
                new Binding("SelectedItem.ResetToZero", converter: booleanNotConverter));
            unitInputLayout.InputView = unitGrid;

            var reasonLabel = new Label
            {
                Margin = new Thickness(10, 0, 20, 0),
                LineBreakMode = LineBreakMode.WordWrap,
                Text = "Reason",
                VerticalTextAlignment = TextAlignment.Center
            };
            reasonLabel.SetBinding(IsEnabledProperty, new Binding("SelectedItem.ResetToZero", converter: booleanNotConverter));

            var reasonComboBox = new SfComboBox
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.Transparent,
                HeightRequest = 100,
                DisplayMemberPath = "InventoryAdjustReason1",
                IsEditableMode = false,
                ItemPadding = new Thickness(0),
                SelectedValuePath = "InventoryAdjustReasonId",
                ShowBorder = false,
                ShowClearButton = false,
                ShowDropDownFooterView = false,
                VerticalOptions = LayoutOptions.Center
            };
            Grid.SetColumn(reasonComboBox, 1);
            reasonComboBox.SetBinding(SfComboBox.DataSourceProperty, new Binding("InventoryAdjustReasons"));
            reasonComboBox.SetBinding(IsEnabledProperty, new Binding("SelectedItem.ResetToZero", converter: booleanNotConverter));
            reasonComboBox.SetBinding(SfComboBox.SelectedValueProperty,
                new Binding("SelectedItem.InventoryAdjustReasonId", BindingMode.TwoWay) { UpdateSourceEventName = "PropertyChanged" });

            var reasonGrid = new Grid
            {
                ColumnDefinitions =
                {
                    new ColumnDefinition { Width = GridLength.Auto },
                    new ColumnDefinition()
                }
            };
            reasonGrid.Children.Add(reasonLabel);
            reasonGrid.Children.Add(reasonComboBox);

            var reasonFrame = new Frame
            {
                Padding = new Thickness(0),
                BorderColor = Color.Gray,
                CornerRadius = 7,
                Content = reasonGrid
            };
            reasonFrame.SetBinding(IsEnabledProperty, new Binding("SelectedItem.ResetToZero", converter: booleanNotConverter));

            ckResetToZero = new SfCheckBox
            {
                StyleId = "ckResetToZero",
                BorderWidth = 3,
                CheckedColor = Color.Red,
                ControlSize = 44,
                CornerRadius = 3,
                FontSize = 20,
                IsThreeState = false,
                Text = "Reset to zero"
            };
            ckResetToZero.SetBinding(SfCheckBox.IsCheckedProperty,
                new Binding("SelectedItem.ResetToZero", BindingMode.TwoWay) { UpdateSourceEventName = "PropertyChanged" });

            var saveButton = new SfButton
            {
                Padding = new Thickness(20),
                CommandParameter = "save",
                CornerRadius = new Thickness(8)
            };
            saveButton.SetBinding(SfButton.BackgroundColorProperty, new Binding("Dataservice.AppTheme.AppThemeDark"));
            saveButton.SetBinding(SfButton.CommandProperty, new Binding("MainButtonCommand"));
            saveButton.SetBinding(SfButton.TextProperty, new Binding("TT_SAVECHANGES"));

            var itemInformationLabel = new Label
            {
                Margin = new Thickness(0, 20, 0, 20),
                FontAttributes = FontAttributes.Bold,
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                Text = "Item Information"
            };

            var infoGrid = new Grid
            {
                Margin = new Thickness(25, 0, 0, 0),
                ColumnDefinitions =
                {
                    new ColumnDefinition(),
                    new ColumnDefinition()
                },
                RowDefinitions =
                {
                    new RowDefinition(),
                    new RowDefinition(),
                    new RowDefinition(),
                    new RowDefinition(),
                    new RowDefinition(),
                    new RowDefinition()
                }
            };
            AddInfoRow(infoGrid, 0, "Remaining", new Binding("SelectedItem.QuantityRemaining"));
            AddInfoRow(infoGrid, 1, "Value", new Binding("SelectedItem.QuantityRemainingValue", converter: currencyConverter));
            AddInfoRow(infoGrid, 2, "Reorder Level", new Binding("SelectedItem.ReorderLevel"));
            AddInfoRow(infoGrid, 3, "Maximum Qty", new Binding("SelectedItem.MaximumQuantity"));
            AddInfoRow(infoGrid, 4, "Count Interval", new Binding("SelectedItem.CountTimeText"));
            AddInfoRow(infoGrid, 5, "Last Count", new Binding("SelectedItem.LastCount"));

            var infoScrollView = new ScrollView { Content = infoGrid };

            Content = new StackLayout
            {
                Margin = new Thickness(25, 0, 25, 25),
                Children =
                {
                    itemNameLabel,
                    instructionsLabel,
                    unitInputLayout,
                    reasonFrame,
                    ckResetToZero,
                    saveButton,
                    itemInformationLabel,
                    infoScrollView
                }
            };
        }

        /// <summary>
        /// Column 0 holds the caption, column 1 the bound value; row must exist in the grid's
        /// RowDefinitions.
        /// </summary>
        private static void AddInfoRow(Grid grid, int row, string caption, BindingBase valueBinding)
        {
            Label captionLabel = CreateInfoLabel();
            captionLabel.Text = caption;
            grid.Children.Add(captionLabel, 0, row);

            Label valueLabel = CreateInfoLabel();
            // The binding is applied as given, so any converter on it formats the value, as with
            // currency on the Value row.
            valueLabel.SetBinding(Label.TextProperty, valueBinding);
            grid.Children.Add(valueLabel, 1, row);
        }

        /// <summary>
        /// Caption and value labels share this style, so every info row looks the same.
        /// </summary>
        private static Label CreateInfoLabel()
        {
            return new Label
            {
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Start,
                TextColor = Color.DimGray
            };
        }

        /// <summary>
        /// Looks in the page's own resources first, then the application's, so a page-level
        /// converter overrides an app-wide one with the same key. Returns null when neither has the
        /// key or the value isn't a converter; the bindings then pass values through unconverted.
        /// </summary>
        private IValueConverter FindConverter(string key)
        {
            if (Resources != null && Resources.TryGetValue(key, out object value))
                return value as IValueConverter;
            if (Application.Current != null && Application.Current.Resources.TryGetValue(key, out value))
                return value as IValueConverter;
            // A null converter leaves the bindings unconverted rather than throwing.
            return null;
        }
    }
}
