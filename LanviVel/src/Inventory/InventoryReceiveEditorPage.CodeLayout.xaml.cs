/*
 * Builds the receive-inventory editor in code: vendor and unit pickers, quantity, invoice number
 * and total cost inputs, a save button, and an item details grid. Pickers and inputs write back
 * through TwoWayBinding on each change, so SelectedSupplier, SelectedItemUnit and the
 * InventoryReceived fields hold what is on screen when MainButtonCommand runs with "save". The
 * quantity's side label follows SelectedItemUnit.Description, so picking a unit relabels it. The
 * unit cost converter is resolved through FindConverter.
 */
namespace LanviVel.Views.Inventory {
    using Syncfusion.SfNumericTextBox.XForms;
    using Syncfusion.XForms.ComboBox;
    using Syncfusion.XForms.TextInputLayout;
    using Xamarin.Forms;
    using Xamarin.Forms.Xaml;

    public partial class InventoryReceiveEditorPage : ContentPage {

        /// <summary>
        /// Builds the page in code. Every binding path resolves against the page's BindingContext,
        /// which is set elsewhere.
        /// </summary>
        private void InitializeComponent() {
            this.SetBinding(Page.TitleProperty, "TT_RECEIVEINVENTORY");

            StackLayout mainLayout = new StackLayout {
                Margin = new Thickness(25, 0, 25, 25)
            };

            Label itemNameLabel = new Label {
                Margin = new Thickness(10),
                FontSize = Device.GetNamedSize(NamedSize.Medium, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center
            };
            Grid.SetColumnSpan(itemNameLabel, 3);
            itemNameLabel.SetBinding(Label.TextProperty, "SelectedItem.ItemName");
            mainLayout.Children.Add(itemNameLabel);

            Grid vendorGrid = new Grid();
            vendorGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(100) });
            vendorGrid.ColumnDefinitions.Add(new ColumnDefinition());
            vendorGrid.Children.Add(new Label {
                Margin = new Thickness(10, 0, 20, 0),
                Text = "Vendor",
                VerticalTextAlignment = TextAlignment.Center
            });
            SfComboBox vendorComboBox = new SfComboBox {
                Margin = new Thickness(0),
                BackgroundColor = Color.Transparent,
                VerticalOptions = LayoutOptions.Center
            };
            Grid.SetColumn(vendorComboBox, 1);
            vendorComboBox.SetBinding(SfComboBox.DataSourceProperty, "Suppliers");
            vendorComboBox.SetValue(SfComboBox.DisplayMemberPathProperty, "Supplier1");
            vendorComboBox.SetValue(SfComboBox.IsEditableModeProperty, false);
            vendorComboBox.SetValue(SfComboBox.ItemPaddingProperty, new Thickness(0));
            vendorComboBox.SetBinding(SfComboBox.SelectedItemProperty, TwoWayBinding("SelectedSupplier"));
            vendorComboBox.SetValue(SfComboBox.ShowBorderProperty, false);
            vendorComboBox.SetValue(SfComboBox.ShowClearButtonProperty, false);
            vendorComboBox.SetValue(SfComboBox.ShowDropDownFooterViewProperty, false);
            vendorComboBox.SetValue(SfComboBox.ItemTemplateProperty, new DataTemplate(() => {
                Label label = new Label {
                    Margin = new Thickness(10, 0),
                    VerticalTextAlignment = TextAlignment.Center
                };
                label.SetBinding(Label.TextProperty, new Binding("Supplier1"));
                return label;
            }));
            vendorGrid.Children.Add(vendorComboBox);
            mainLayout.Children.Add(new Frame {
                Margin = new Thickness(0, 0, 0, 15),
                Padding = new Thickness(0),
                BorderColor = Color.Gray,
                CornerRadius = 7f,
                HeightRequest = 275d,
                Content = vendorGrid
            });

            Grid unitGrid = new Grid();
            unitGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(100) });
            unitGrid.ColumnDefinitions.Add(new ColumnDefinition());
            unitGrid.Children.Add(new Label {
                Margin = new Thickness(10, 0, 20, 0),
                Text = "Unit",
                VerticalTextAlignment = TextAlignment.Center
            });
            SfComboBox unitComboBox = new SfComboBox {
                Margin = new Thickness(0),
                BackgroundColor = Color.Transparent,
                VerticalOptions = LayoutOptions.Center
            };
            Grid.SetColumn(unitComboBox, 1);
            unitComboBox.SetBinding(SfComboBox.DataSourceProperty, "ItemUnits");
            unitComboBox.SetValue(SfComboBox.DisplayMemberPathProperty, "Description");
            unitComboBox.SetValue(SfComboBox.IsEditableModeProperty, false);
            unitComboBox.SetValue(SfComboBox.ItemPaddingProperty, new Thickness(0));
            unitComboBox.SetBinding(SfComboBox.SelectedItemProperty, TwoWayBinding("SelectedItemUnit"));
            unitComboBox.SetValue(SfComboBox.ShowBorderProperty, false);
            unitComboBox.SetValue(SfComboBox.ShowClearButtonProperty, false);
            unitComboBox.SetValue(SfComboBox.ShowDropDownFooterViewProperty, false);
            unitComboBox.SetValue(SfComboBox.ItemTemplateProperty, new DataTemplate(() => {
                Label label = new Label {
                    Margin = new Thickness(10, 0),
                    VerticalTextAlignment = TextAlignment.Center
                };
                label.SetBinding(Label.TextProperty, new Binding("Description"));
                return label;
            }));
            unitGrid.Children.Add(unitComboBox);
            mainLayout.Children.Add(new Frame {
                Margin = new Thickness(0, 0, 0, 15),
                Padding = new Thickness(0),
                BorderColor = Color.Gray,
                CornerRadius = 7f,
                HeightRequest = 275d,
                Content = unitGrid
            });

            SfTextInputLayout quantityLayout = new SfTextInputLayout {
                Margin = new Thickness(0, 0, 0, 0)
            };
            quantityLayout.SetValue(SfTextInputLayout.ContainerTypeProperty, ContainerType.Filled);
            quantityLayout.SetValue(SfTextInputLayout.FocusedColorProperty, Color.DimGray);
            quantityLayout.SetValue(SfTextInputLayout.HintProperty, "Quantity");
            quantityLayout.SetValue(SfTextInputLayout.ShowHelperTextProperty, true);
            quantityLayout.SetValue(SfTextInputLayout.UnfocusedColorProperty, Color.Gray);
            Grid quantityGrid = new Grid();
            quantityGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(2, GridUnitType.Star) });
            quantityGrid.ColumnDefinitions.Add(new ColumnDefinition());
            Entry quantityEntry = new Entry {
                Keyboard = Keyboard.Numeric
            };
            quantityEntry.SetBinding(Entry.TextProperty, TwoWayBinding("InventoryReceived.QtyReceived"));
            quantityGrid.Children.Add(quantityEntry);
            Label unitDescriptionLabel = new Label {
                VerticalTextAlignment = TextAlignment.Center
            };
            Grid.SetColumn(unitDescriptionLabel, 1);
            unitDescriptionLabel.SetBinding(Label.TextProperty, "SelectedItemUnit.Description");
            quantityGrid.Children.Add(unitDescriptionLabel);
            quantityLayout.SetValue(SfTextInputLayout.InputViewProperty, quantityGrid);
            mainLayout.Children.Add(quantityLayout);

            SfTextInputLayout invoiceLayout = new SfTextInputLayout();
            invoiceLayout.SetValue(SfTextInputLayout.ContainerTypeProperty, ContainerType.Filled);
            invoiceLayout.SetValue(SfTextInputLayout.FocusedColorProperty, Color.DimGray);
            invoiceLayout.SetValue(SfTextInputLayout.HintProperty, "Invoice Number");
            invoiceLayout.SetValue(SfTextInputLayout.ShowHelperTextProperty, true);
            invoiceLayout.SetValue(SfTextInputLayout.UnfocusedColorProperty, Color.Gray);
            Entry invoiceEntry = new Entry();
            invoiceEntry.SetBinding(Entry.TextProperty, TwoWayBinding("InventoryReceived.InvoiceNumber"));
            invoiceLayout.SetValue(SfTextInputLayout.InputViewProperty, invoiceEntry);
            mainLayout.Children.Add(invoiceLayout);

            SfTextInputLayout totalCostLayout = new SfTextInputLayout();
            totalCostLayout.SetValue(SfTextInputLayout.ContainerTypeProperty, ContainerType.Filled);
            totalCostLayout.SetValue(SfTextInputLayout.FocusedColorProperty, Color.DimGray);
            totalCostLayout.SetValue(SfTextInputLayout.HelperTextProperty, "Required *");
            totalCostLayout.SetValue(SfTextInputLayout.HintProperty, "Total Cost");
            totalCostLayout.SetValue(SfTextInputLayout.ShowHelperTextProperty, false);
            totalCostLayout.SetValue(SfTextInputLayout.UnfocusedColorProperty, Color.Gray);
            SfNumericTextBox totalCostBox = new SfNumericTextBox();
            totalCostBox.SetValue(SfNumericTextBox.FormatStringProperty, "c");
            totalCostBox.SetBinding(SfNumericTextBox.ValueProperty, TwoWayBinding("InventoryReceived.TotalCost"));
            totalCostLayout.SetValue(SfTextInputLayout.InputViewProperty, totalCostBox);
            mainLayout.Children.Add(totalCostLayout);

            Button saveButton = new Button {
                Padding = new Thickness(10),
                CommandParameter = "save"
            };
            saveButton.SetBinding(Button.CommandProperty, "MainButtonCommand");
            saveButton.SetBinding(Button.TextProperty, "TT_SAVE");
            mainLayout.Children.Add(saveButton);

            mainLayout.Children.Add(new Label {
                Margin = new Thickness(0, 20, 0, 20),
                FontAttributes = FontAttributes.Bold,
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                Text = "Item Information"
            });

            Grid detailsGrid = new Grid {
                Margin = new Thickness(25, 0, 0, 0)
            };
            detailsGrid.ColumnDefinitions.Add(new ColumnDefinition());
            detailsGrid.ColumnDefinitions.Add(new ColumnDefinition());
            for (int row = 0; row < 8; row++) {
                detailsGrid.RowDefinitions.Add(new RowDefinition());
            }
            AddDetailRow(detailsGrid, 0, "Stock Aisle", new Binding("SelectedItem.AisleName"));
            AddDetailRow(detailsGrid, 1, "Unit SKU", new Binding("SelectedItem.UnitSKU"));
            AddDetailRow(detailsGrid, 2, "Pack SKU", new Binding("SelectedItem.PackSKU"));
            AddDetailRow(detailsGrid, 3, "Case SKU", new Binding("SelectedItem.CaseSKU"));
            AddDetailRow(detailsGrid, 4, "Items Per Pack", new Binding("SelectedItem.ItemsPerPack"));
            AddDetailRow(detailsGrid, 5, "Packs Per Case", new Binding("SelectedItem.PacksPerCase"));
            AddDetailRow(detailsGrid, 6, "Quantity Remaining", new Binding("SelectedItem.QtyRemaining"));
            AddDetailRow(detailsGrid, 7, "Unit Cost", new Binding("SelectedItem.UnitCost", converter: FindConverter("CurrencyConverter")));
            mainLayout.Children.Add(new ScrollView {
                Content = detailsGrid
            });

            this.Content = mainLayout;
        }

        /// <summary>
        /// Each call makes a new binding, so no binding instance is shared between controls.
        /// </summary>
        private static BindingBase TwoWayBinding(string path) {
            BindingExtension extension = new BindingExtension {
                Path = path,
                Mode = BindingMode.TwoWay,
                UpdateSourceEventName = "PropertyChanged"
            };
            // Builds the binding the way XAML's {Binding} would, with TwoWay mode and a
            // PropertyChanged update trigger, so the view model sees each keystroke rather than
            // only on focus loss. ProvideValue is given a null service provider.
            return ((IMarkupExtension<BindingBase>)extension).ProvideValue(null);
        }

        /// <summary>
        /// Page resources take precedence over application resources. If neither holds the key, the
        /// application lookup throws.
        /// </summary>
        private IValueConverter FindConverter(string key) {
            // The cast throws if the key holds something other than an IValueConverter, and the
            // application lookup below casts the same way.
            if (this.Resources != null && this.Resources.TryGetValue(key, out object value)) {
                return (IValueConverter)value;
            }
            return (IValueConverter)Application.Current.Resources[key];
        }

        /// <summary>
        /// Places the caption in column 0 and the bound value in column 1 of the given row.
        /// </summary>
        private static void AddDetailRow(Grid grid, int row, string caption, BindingBase valueBinding) {
            // Rows 0 to 7 match the eight RowDefinitions the caller adds. Row and column are set
            // as attached properties before each label joins the grid.
            Label captionLabel = CreateDetailLabel();
            Grid.SetRow(captionLabel, row);
            Grid.SetColumn(captionLabel, 0);
            captionLabel.Text = caption;
            grid.Children.Add(captionLabel);

            Label valueLabel = CreateDetailLabel();
            Grid.SetRow(valueLabel, row);
            Grid.SetColumn(valueLabel, 1);
            valueLabel.SetBinding(Label.TextProperty, valueBinding);
            grid.Children.Add(valueLabel);
        }

        /// <summary>
        /// Returns a new label each time, because a label can have only one parent.
        /// </summary>
        private static Label CreateDetailLabel() {
            return new Label {
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Start,
                TextColor = Color.DimGray
            };
        }
    }
}
