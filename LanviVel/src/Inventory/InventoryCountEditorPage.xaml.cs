/*
 * Builds the inventory count editor in code and binds it to the InventoryCountEditorPageViewModel
 * from the Ioc container. The count entries, the reason picker and the reset check box write
 * straight back to SelectedItem on every change, and the save button sends "save" to
 * MainButtonCommand. Checking reset to zero sets SelectedItem.ResetToZero. Every control bound
 * through CreateNotResetToZeroBinding reads that value to set its enabled state. Converters are
 * taken from application resources while the layout is built, so they must be registered before
 * the page is constructed.
 */
using System;
using NormeVia.ViewModels.Inventory;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LormeTia;
using Syncfusion.XForms;
using Syncfusion.XForms.Buttons;
using Syncfusion.XForms.ComboBox;
using Syncfusion.XForms.TextInputLayout;
using NormeVia.ViewModels;

namespace LanviVel.Views.Inventory;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class InventoryCountEditorPage : ContentPage {
    public InventoryCountEditorPage() {
        try {
            // Content is only assigned at the end of InitializeComponent, so a missing converter
            // resource leaves the page empty. BindingContext is then never set, because the
            // exception skips the next line.
            InitializeComponent();
            // Throws if the view model isn't registered.
            BindingContext = Ioc.Default.GetRequiredService<InventoryCountEditorPageViewModel>();
        }
        catch (Exception err) {
            // Swallowing the exception keeps the app running, but the page may show with a partial
            // layout or no binding context.
            Crashes.TrackError(err);
        }
    }

        /// <summary>
        /// Assigned here by InitializeComponent and also by __InitComponentRuntime, which looks the
        /// check box up by name.
        /// </summary>
        private SfCheckBox ckResetToZero;


        /// <summary>
        /// Controls are added to the StackLayout in display order. The count layouts, reason label,
        /// combo box and frame each get their own not-reset binding, so they are enabled and
        /// disabled together.
        /// </summary>
        private void InitializeComponent()
        {
            this.SetBinding(TitleProperty, "TT_INVENTORYCOUNT");

            var itemNameLabel = new Label
            {
                Margin = new Thickness(10),
                FontSize = Device.GetNamedSize(NamedSize.Medium, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center
            };
            Grid.SetColumnSpan(itemNameLabel, 3);
            itemNameLabel.SetBinding(Label.TextProperty, "SelectedItem.ItemName");

            var unitLayout = CreateCountInputLayout("Unit", "SelectedItem.PhysicalCountUnit", "SelectedItem.PhysicalCountUnitName");

            var packLayout = CreateCountInputLayout("Pack", "SelectedItem.PhysicalCountPack", "SelectedItem.PhysicalCountPackName");
            packLayout.SetBinding(SfTextInputLayout.HelperTextProperty, CreateHelperTextBinding("SelectedItem.ItemsPerPack", "Units Per Pack"));

            var caseLayout = CreateCountInputLayout("Case", "SelectedItem.PhysicalCountCase", "SelectedItem.PhysicalCountCaseName");
            caseLayout.SetBinding(SfTextInputLayout.HelperTextProperty, CreateHelperTextBinding("SelectedItem.PacksPerCase", "Packs Per Case"));

            var reasonLabel = new Label
            {
                Margin = new Thickness(10, 0, 20, 0),
                LineBreakMode = LineBreakMode.WordWrap,
                Text = "Reason",
                VerticalTextAlignment = TextAlignment.Center
            };
            reasonLabel.SetBinding(VisualElement.IsEnabledProperty, CreateNotResetToZeroBinding());

            var reasonComboBox = new SfComboBox
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.Transparent,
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
            reasonComboBox.SetBinding(SfComboBox.DataSourceProperty, "InventoryAdjustReasons");
            reasonComboBox.SetBinding(VisualElement.IsEnabledProperty, CreateNotResetToZeroBinding());
            reasonComboBox.SetBinding(SfComboBox.SelectedValueProperty, new Binding("SelectedItem.InventoryAdjustReasonId", BindingMode.TwoWay) { UpdateSourceEventName = "PropertyChanged" });

            var reasonGrid = new Grid();
            reasonGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            reasonGrid.ColumnDefinitions.Add(new ColumnDefinition());
            reasonGrid.Children.Add(reasonLabel);
            reasonGrid.Children.Add(reasonComboBox);

            var reasonFrame = new Frame
            {
                Padding = new Thickness(0),
                BorderColor = Color.Gray,
                CornerRadius = 7,
                HeightRequest = 250,
                Content = reasonGrid
            };
            reasonFrame.SetBinding(VisualElement.IsEnabledProperty, CreateNotResetToZeroBinding());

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
            ckResetToZero.SetBinding(SfCheckBox.IsCheckedProperty, new Binding("SelectedItem.ResetToZero", BindingMode.TwoWay) { UpdateSourceEventName = "PropertyChanged" });

            var saveButton = new SfButton
            {
                Padding = new Thickness(20),
                CornerRadius = new Thickness(8),
                CommandParameter = "save"
            };
            saveButton.SetBinding(SfButton.BackgroundColorProperty, "Dataservice.AppTheme.AppThemeDark");
            saveButton.SetBinding(SfButton.CommandProperty, "MainButtonCommand");
            saveButton.SetBinding(SfButton.TextProperty, "TT_SAVECHANGES");

            var itemInformationLabel = new Label
            {
                Margin = new Thickness(0, 20, 0, 20),
                FontAttributes = FontAttributes.Bold,
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                Text = "Item Information"
            };

            var itemInformationGrid = new Grid { Margin = new Thickness(25, 0, 0, 0) };
            itemInformationGrid.ColumnDefinitions.Add(new ColumnDefinition());
            itemInformationGrid.ColumnDefinitions.Add(new ColumnDefinition());
            for (var row = 0; row < 6; row++)
            {
                itemInformationGrid.RowDefinitions.Add(new RowDefinition());
            }

            AddInformationRow(itemInformationGrid, 0, "Remaining", new Binding("SelectedItem.QuantityRemaining"));
            AddInformationRow(itemInformationGrid, 1, "Value", new Binding("SelectedItem.QuantityRemainingValue", converter: GetResource<IValueConverter>("CurrencyConverter")));
            AddInformationRow(itemInformationGrid, 2, "Reorder Level", new Binding("SelectedItem.ReorderLevel"));
            AddInformationRow(itemInformationGrid, 3, "Maximum Qty", new Binding("SelectedItem.MaximumQuantity"));
            AddInformationRow(itemInformationGrid, 4, "Count Interval", new Binding("SelectedItem.CountTimeText"));
            AddInformationRow(itemInformationGrid, 5, "Last Count", new Binding("SelectedItem.LastCount"));

            var itemInformationScrollView = new ScrollView { Content = itemInformationGrid };

            var layout = new StackLayout { Margin = new Thickness(25, 0, 25, 25) };
            layout.Children.Add(itemNameLabel);
            layout.Children.Add(unitLayout);
            layout.Children.Add(packLayout);
            layout.Children.Add(caseLayout);
            layout.Children.Add(reasonFrame);
            layout.Children.Add(ckResetToZero);
            layout.Children.Add(saveButton);
            layout.Children.Add(itemInformationLabel);
            layout.Children.Add(itemInformationScrollView);

            Content = layout;
        }

        /// <summary>
        /// Each count row is a filled input layout whose input view is a two-column grid. With 2*
        /// and 1* widths, the numeric entry gets two thirds of the row and the unit name label one
        /// third, e.g. 200 and 100 of a 300-wide row.
        /// </summary>
        private static SfTextInputLayout CreateCountInputLayout(string hint, string countPath, string unitNamePath)
        {
            var countEntry = new Entry { Keyboard = Keyboard.Numeric };
            // PropertyChanged pushes every keystroke to the item, so partially typed or
            // non-numeric text reaches the source before the user leaves the field.
            countEntry.SetBinding(Entry.TextProperty, new Binding(countPath, BindingMode.TwoWay) { UpdateSourceEventName = "PropertyChanged" });

            var unitNameLabel = new Label { VerticalTextAlignment = TextAlignment.Center };
            Grid.SetColumn(unitNameLabel, 1);
            unitNameLabel.SetBinding(Label.TextProperty, unitNamePath);

            var inputGrid = new Grid();
            inputGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(2, GridUnitType.Star) });
            inputGrid.ColumnDefinitions.Add(new ColumnDefinition());
            inputGrid.Children.Add(countEntry);
            inputGrid.Children.Add(unitNameLabel);

            var inputLayout = new SfTextInputLayout
            {
                ContainerType = ContainerType.Filled,
                FocusedColor = Color.DimGray,
                Hint = hint,
                ShowHelperText = true,
                UnfocusedColor = Color.Gray,
                InputView = inputGrid
            };
            // Row and column placement only applies when the layout sits inside a Grid; in the
            // StackLayout used here these values are ignored.
            Grid.SetRow(inputLayout, 7);
            Grid.SetColumn(inputLayout, 0);
            Grid.SetColumnSpan(inputLayout, 3);
            // While the stock is being reset to zero, the counts cannot be edited.
            inputLayout.SetBinding(SfTextInputLayout.IsEnabledProperty, CreateNotResetToZeroBinding());
            return inputLayout;
        }

        /// <summary>
        /// Each caller gets its own Binding instance, since one instance should not be shared
        /// across several targets.
        /// </summary>
        private static Binding CreateNotResetToZeroBinding()
        {
            return new Binding("SelectedItem.ResetToZero", converter: GetResource<IValueConverter>("BooleanNotConverter"));
        }

        private static MultiBinding CreateHelperTextBinding(string quantityPath, string caption)
        {
            var binding = new MultiBinding { Converter = GetResource<IMultiValueConverter>("CombineStringsConverter") };
            binding.Bindings.Add(new Binding(quantityPath));
            // The caption is supplied as a binding with a fixed source, so the converter receives
            // it alongside the quantity, e.g. 12 and "Units Per Pack".
            binding.Bindings.Add(new Binding(".", source: caption));
            return binding;
        }

        /// <summary>
        /// Uses the Add(view, column, row) overload, so the caption lands in column 0 and the value
        /// in column 1. Rows 0 to 5 match the six RowDefinitions that InitializeComponent adds.
        /// </summary>
        private static void AddInformationRow(Grid grid, int row, string caption, Binding valueBinding)
        {
            var captionLabel = CreateInformationLabel();
            captionLabel.Text = caption;
            grid.Children.Add(captionLabel, 0, row);

            var valueLabel = CreateInformationLabel();
            valueLabel.SetBinding(Label.TextProperty, valueBinding);
            grid.Children.Add(valueLabel, 1, row);
        }

        /// <summary>
        /// Returns a new label on each call, since one view can sit in only one cell.
        /// </summary>
        private static Label CreateInformationLabel()
        {
            return new Label
            {
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Start,
                TextColor = Color.DimGray
            };
        }

        private static T GetResource<T>(string key)
        {
            // The resource must be registered in the application resources before this page is
            // built; a missing key throws, and a wrong type fails the cast.
            return (T)Application.Current.Resources[key];
        }
    
    }
