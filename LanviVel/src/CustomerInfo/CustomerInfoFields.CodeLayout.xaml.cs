/*
 * Builds the customer information page entirely in code: a grid whose first row scrolls a stack of
 * input panels, whose second row is a one-unit separator and whose 65-unit third row holds the
 * bottom button bar. Labels, hints and values bind to paths on the page's BindingContext, mostly
 * under SelectedCustomer and SelectedCustomerDetail. Small static helpers make each editor, input
 * layout, border and two-way binding the same way. The address and delivery-zone lists take item
 * templates from loader objects given their enclosing views, with the page last.
 */
using LormeTia;
using NormeVia.ViewModels.CustomerInfo;
using Syncfusion.SfAutoComplete.XForms;
using Syncfusion.XForms.Border;
using Syncfusion.XForms.Buttons;
using Syncfusion.XForms.TextInputLayout;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;


namespace LanviVel.Views.CustomerInfo
{
    public partial class CustomerInfoFieldsPage : ContentPage
    {
        /// <summary>
        /// Always this page; it serves as the explicit source for the street autocomplete's text
        /// binding.
        /// </summary>
        private CustomerInfoFieldsPage customerInfoFieldsPage;
        private Editor txtPhone;
        private Editor txtAlternatePhone;
        private SfBorder bdAddresses;
        private SfBorder bdDeliveryZones;
        private CollectionView lvDeliveryZones;
        private SfAutoComplete txtAddressStreet;
        /// <summary>
        /// The first two colour the taxable and tax-exempt frames from SelectedCustomer.TaxExempt;
        /// mbTaxExempt2 builds the tax-exempt label text.
        /// </summary>
        private MultiBinding mbTaxExempt0;
        private MultiBinding mbTaxExempt1;
        private MultiBinding mbTaxExempt2;
        private Editor txtUserDefinedField1;
        private Editor txtUserDefinedField2;
        private Editor txtUserDefinedField3;

        /// <summary>
        /// Constructors call this before setting BindingContext, so the bindings made here stay
        /// unresolved until then, and the named fields are null before it runs.
        /// </summary>
        private void InitializeComponent()
        {
            customerInfoFieldsPage = this;
            StyleId = "customerInfoFieldsPage";
            SetBinding(TitleProperty, "TT_CUSTOMERINFORMATION");
            SetBinding(BackgroundColorProperty, "Dataservice.AppTheme.AppThemeDark");

            var mainGrid = new Grid
            {
                Margin = new Thickness(10),
                VerticalOptions = LayoutOptions.FillAndExpand
            };
            mainGrid.SetBinding(BackgroundColorProperty, "Dataservice.AppTheme.AppThemeDark");
            mainGrid.RowDefinitions.Add(new RowDefinition());
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1) });
            mainGrid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(65) });

            var scrollView = new ScrollView { HorizontalOptions = LayoutOptions.StartAndExpand };
            var fieldsStack = new StackLayout();

            // Phone numbers
            txtPhone = CreateEditor(TwoWayBinding("PhoneNumberText"));
            txtPhone.StyleId = "txtPhone";
            var phoneLayout = CreateInputLayout("TT_PHONE", txtPhone);
            phoneLayout.Margin = new Thickness(10, 0);

            txtAlternatePhone = CreateEditor(new Binding("AlternatePhoneText"));
            txtAlternatePhone.StyleId = "txtAlternatePhone";
            var alternatePhoneLayout = CreateInputLayout("TT_ALTERNATEPHONE", txtAlternatePhone);
            alternatePhoneLayout.Margin = new Thickness(10, 0);

            var phoneStack = new StackLayout { Orientation = StackOrientation.Horizontal };
            phoneStack.Children.Add(phoneLayout);
            phoneStack.Children.Add(alternatePhoneLayout);
            fieldsStack.Children.Add(phoneStack);

            // Names
            var lastNameEntry = new Entry { MaxLength = 50, TextColor = Color.White };
            lastNameEntry.SetBinding(Entry.TextProperty, "SelectedCustomer.LastName");
            var lastNameLayout = CreateInputLayout("TT_LASTNAME", lastNameEntry);
            lastNameLayout.Margin = new Thickness(10);

            var firstNameEditor = CreateEditor(new Binding("SelectedCustomer.FirstName"));
            var firstNameLayout = CreateInputLayout("TT_FIRSTNAME", firstNameEditor);
            firstNameLayout.Margin = new Thickness(10);

            var nameStack = new StackLayout { Orientation = StackOrientation.Horizontal };
            nameStack.Children.Add(lastNameLayout);
            nameStack.Children.Add(firstNameLayout);
            fieldsStack.Children.Add(nameStack);

            // Saved addresses
            bdAddresses = CreateBorder("bdAddresses");
            bdAddresses.HeightRequest = 55;

            var addressesGrid = new Grid();
            addressesGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(125) });
            addressesGrid.ColumnDefinitions.Add(new ColumnDefinition());
            addressesGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(125) });
            addressesGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(125) });

            var addressLabel = new Label
            {
                FontAttributes = FontAttributes.Bold,
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };
            addressLabel.SetBinding(Label.TextProperty, "TT_ADDRESS");
            addressesGrid.Children.Add(addressLabel);

            var addressesList = new CollectionView
            {
                ItemsLayout = new GridItemsLayout(ItemsLayoutOrientation.Horizontal)
                {
                    HorizontalItemSpacing = 20,
                    Span = 1
                }
            };
            Grid.SetColumn(addressesList, 1);
            addressesList.SetBinding(ItemsView.ItemsSourceProperty, "SelectedCustomer.CustomerDetails");

            var addressTemplateLoader = new AddressItemTemplate { root = this };
            var addressTemplate = new DataTemplate(addressTemplateLoader.LoadDataTemplate);
            addressTemplateLoader.parentValues = new object[]
            {
                addressTemplate, addressesList, addressesGrid, bdAddresses, fieldsStack, scrollView, mainGrid, this
            };
            addressesList.ItemTemplate = addressTemplate;

            addressesGrid.Children.Add(addressesList);
            bdAddresses.Content = addressesGrid;
            fieldsStack.Children.Add(bdAddresses);

            // Delivery zones
            bdDeliveryZones = CreateBorder("bdDeliveryZones");
            bdDeliveryZones.HeightRequest = 55;

            var deliveryZonesGrid = new Grid();
            deliveryZonesGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(75) });
            deliveryZonesGrid.ColumnDefinitions.Add(new ColumnDefinition());

            var deliveryChargeLabel = new Label
            {
                FontAttributes = FontAttributes.Bold,
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };
            deliveryChargeLabel.SetBinding(Label.TextProperty, "TT_DELIVERYCHARGE");
            deliveryZonesGrid.Children.Add(deliveryChargeLabel);

            lvDeliveryZones = new CollectionView
            {
                StyleId = "lvDeliveryZones",
                ItemsLayout = new GridItemsLayout(ItemsLayoutOrientation.Horizontal)
                {
                    HorizontalItemSpacing = 25,
                    Span = 1
                }
            };
            Grid.SetColumn(lvDeliveryZones, 1);
            lvDeliveryZones.SetBinding(ItemsView.ItemsSourceProperty, "DeliveryZonesList");

            var deliveryZoneTemplateLoader = new DeliveryZoneItemTemplate { root = this };
            var deliveryZoneTemplate = new DataTemplate(deliveryZoneTemplateLoader.LoadDataTemplate);
            deliveryZoneTemplateLoader.parentValues = new object[]
            {
                deliveryZoneTemplate, lvDeliveryZones, deliveryZonesGrid, bdDeliveryZones, fieldsStack, scrollView, mainGrid, this
            };
            lvDeliveryZones.ItemTemplate = deliveryZoneTemplate;

            deliveryZonesGrid.Children.Add(lvDeliveryZones);
            bdDeliveryZones.Content = deliveryZonesGrid;
            fieldsStack.Children.Add(bdDeliveryZones);

            // Street number and street
            var streetGrid = new Grid();
            streetGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(200) });
            streetGrid.ColumnDefinitions.Add(new ColumnDefinition());

            var streetNumberEditor = CreateEditor(TwoWayBinding("SelectedCustomerDetail.StreetNumber"));
            var streetNumberLayout = CreateInputLayout("TT_STREETNUMBER", streetNumberEditor);
            streetNumberLayout.Margin = new Thickness(10, 0);
            streetGrid.Children.Add(streetNumberLayout);

            txtAddressStreet = new SfAutoComplete
            {
                StyleId = "txtAddressStreet",
                AutoCompleteMode = AutoCompleteMode.Append,
                FontFamily = "Consolas",
                SuggestionMode = SuggestionMode.Contains,
                TextColor = Color.White
            };
            txtAddressStreet.SetBinding(SfAutoComplete.DataSourceProperty, "StreetsList");
            txtAddressStreet.SetBinding(SfAutoComplete.TextProperty, TwoWayBinding("BindingContext.SelectedCustomerDetail.Street", customerInfoFieldsPage));

            var streetLayout = CreateInputLayout("TT_STREET", txtAddressStreet, false);
            streetLayout.Margin = new Thickness(10, 0);
            Grid.SetColumn(streetLayout, 1);
            streetGrid.Children.Add(streetLayout);
            fieldsStack.Children.Add(streetGrid);

            // Address line 2
            var addressLine2Stack = new StackLayout { Margin = new Thickness(10, 0) };
            var addressLine2Editor = CreateEditor(TwoWayBinding("SelectedCustomerDetail.Street2"));
            addressLine2Stack.Children.Add(CreateInputLayout("TT_ADDRESSLINE2", addressLine2Editor));
            fieldsStack.Children.Add(addressLine2Stack);

            // Address line 3
            var addressLine3Stack = new StackLayout { Margin = new Thickness(10, 0) };
            addressLine3Stack.SetBinding(IsVisibleProperty, "CustomerInfoAddressLine3");
            var addressLine3Editor = CreateEditor(TwoWayBinding("SelectedCustomerDetail.Street3"));
            addressLine3Stack.Children.Add(CreateInputLayout("TT_ADDRESSLINE3", addressLine3Editor));
            fieldsStack.Children.Add(addressLine3Stack);

            // City, region, postal code
            var cityStack = new StackLayout
            {
                Margin = new Thickness(10, 0),
                Orientation = StackOrientation.Horizontal
            };
            cityStack.Children.Add(CreateInputLayout("TT_CITY", CreateEditor(TwoWayBinding("SelectedCustomerDetail.City"))));
            cityStack.Children.Add(CreateInputLayout("TT_REGION", CreateEditor(TwoWayBinding("SelectedCustomerDetail.Region"))));
            cityStack.Children.Add(CreateInputLayout("TT_POSTALCODE", CreateEditor(TwoWayBinding("SelectedCustomerDetail.PostalCode"))));
            fieldsStack.Children.Add(cityStack);

            // Address notes
            var notesStack = new StackLayout { Margin = new Thickness(10, 0) };
            notesStack.SetBinding(IsVisibleProperty, "CustomerInfoAddressNotes");
            notesStack.Children.Add(CreateInputLayout("TT_NOTES", CreateEditor(TwoWayBinding("SelectedCustomerDetail.Notes"))));
            fieldsStack.Children.Add(notesStack);

            // E-mail
            var emailStack = new StackLayout { Margin = new Thickness(10, 0) };
            var emailEditor = CreateEditor(TwoWayBinding("SelectedCustomer.Email"));
            emailEditor.Keyboard = Keyboard.Email;
            emailStack.Children.Add(CreateInputLayout("TT_EMAIL", emailEditor));
            fieldsStack.Children.Add(emailStack);

            // Tax status
            var taxBorder = CreateBorder(null);

            var taxGrid = new Grid();
            taxGrid.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            taxGrid.ColumnDefinitions.Add(new ColumnDefinition());

            var taxStatusLabel = new Label
            {
                FontAttributes = FontAttributes.Bold,
                TextColor = Color.White,
                VerticalOptions = LayoutOptions.Center
            };
            taxStatusLabel.SetBinding(Label.TextProperty, "TT_TAXSTATUS");
            taxGrid.Children.Add(taxStatusLabel);

            var taxStack = new StackLayout
            {
                HorizontalOptions = LayoutOptions.Center,
                Orientation = StackOrientation.Horizontal
            };
            Grid.SetColumn(taxStack, 1);

            var taxableLabel = new Label
            {
                FontAttributes = FontAttributes.Bold,
                TextColor = Color.White
            };
            taxableLabel.SetBinding(Label.TextProperty, "TT_TAXABLE");

            var taxableFrame = new Frame
            {
                Margin = new Thickness(0, 0, 20, 0),
                Padding = new Thickness(10, 5),
                CornerRadius = 12,
                HorizontalOptions = LayoutOptions.Center,
                VerticalOptions = LayoutOptions.Center,
                Content = taxableLabel
            };
            mbTaxExempt0 = new MultiBinding
            {
                Converter = (IMultiValueConverter)Application.Current.Resources["BoolEqualityMultiButtonColorConverter"],
                Bindings =
                {
                    new Binding("SelectedCustomer.TaxExempt"),
                    new Binding(".", source: "true"),
                    new Binding(".", source: "DarkGoldenrod"),
                    new Binding("Dataservice.AppTheme.AppThemeLight")
                }
            };
            taxableFrame.SetBinding(BackgroundColorProperty, mbTaxExempt0);
            taxStack.Children.Add(taxableFrame);

            var taxExemptSwitch = new SfSwitch
            {
                HorizontalOptions = LayoutOptions.Center,
                VerticalOptions = LayoutOptions.Center
            };
            taxExemptSwitch.SetBinding(SfSwitch.IsOnProperty, "SelectedCustomer.TaxExempt");
            taxStack.Children.Add(taxExemptSwitch);

            var taxExemptLabel = new Label
            {
                FontAttributes = FontAttributes.Bold,
                HorizontalOptions = LayoutOptions.Center,
                TextColor = Color.White,
                VerticalOptions = LayoutOptions.Center
            };
            mbTaxExempt2 = new MultiBinding
            {
                Converter = (IMultiValueConverter)Application.Current.Resources["CombineStringsConverter"],
                Bindings =
                {
                    new Binding("TT_TAXEXEMPT"),
                    new Binding(".", source: "*")
                }
            };
            taxExemptLabel.SetBinding(Label.TextProperty, mbTaxExempt2);

            var taxExemptFrame = new Frame
            {
                Margin = new Thickness(20, 0, 0, 0),
                Padding = new Thickness(10, 5),
                CornerRadius = 12,
                HorizontalOptions = LayoutOptions.Center,
                VerticalOptions = LayoutOptions.Center,
                Content = taxExemptLabel
            };
            mbTaxExempt1 = new MultiBinding
            {
                Converter = (IMultiValueConverter)Application.Current.Resources["BoolEqualityMultiButtonColorConverter"],
                Bindings =
                {
                    new Binding("SelectedCustomer.TaxExempt"),
                    new Binding(".", source: "true"),
                    new Binding("Dataservice.AppTheme.AppThemeLight"),
                    new Binding(".", source: "Red")
                }
            };
            taxExemptFrame.SetBinding(BackgroundColorProperty, mbTaxExempt1);
            taxStack.Children.Add(taxExemptFrame);

            taxGrid.Children.Add(taxStack);
            taxBorder.Content = taxGrid;
            fieldsStack.Children.Add(taxBorder);

            // User defined fields
            var userDefinedStack = new StackLayout();

            txtUserDefinedField1 = new Editor { StyleId = "txtUserDefinedField1" };
            txtUserDefinedField1.SetBinding(Editor.TextProperty, "SelectedCustomer.UserDefinedField1");
            userDefinedStack.Children.Add(CreateUserDefinedLayout("UserDefinedField1Label", "UserDefinedField1Enabled", txtUserDefinedField1));

            txtUserDefinedField2 = new Editor { StyleId = "txtUserDefinedField2" };
            txtUserDefinedField2.SetBinding(Editor.TextProperty, "SelectedCustomer.UserDefinedField2");
            userDefinedStack.Children.Add(CreateUserDefinedLayout("UserDefinedField2Label", "UserDefinedField2Enabled", txtUserDefinedField2));

            txtUserDefinedField3 = new Editor { StyleId = "txtUserDefinedField3" };
            txtUserDefinedField3.SetBinding(Editor.TextProperty, "SelectedCustomer.UserDefinedField3");
            userDefinedStack.Children.Add(CreateUserDefinedLayout("UserDefinedField3Label", "UserDefinedField3Enabled", txtUserDefinedField3));

            fieldsStack.Children.Add(userDefinedStack);

            scrollView.Content = fieldsStack;
            mainGrid.Children.Add(scrollView);

            var separator = new BoxView
            {
                Margin = new Thickness(10, 0),
                BackgroundColor = Color.LightGray
            };
            Grid.SetRow(separator, 1);
            mainGrid.Children.Add(separator);

            var bottomButtons = new CustomerInfoBottomButtons();
            Grid.SetRow(bottomButtons, 2);
            mainGrid.Children.Add(bottomButtons);

            Content = mainGrid;
        }

        /// <summary>
        /// The hint text is bound, not set, so hintPath is a property path on the page's
        /// BindingContext, not a literal label.
        /// </summary>
        private static SfTextInputLayout CreateInputLayout(string hintPath, View inputView, bool fillAndExpand = true)
        {
            var layout = new SfTextInputLayout
            {
                ContainerType = ContainerType.Filled,
                FocusedColor = Color.Yellow,
                UnfocusedColor = Color.White,
                InputView = inputView
            };
            // Passing false leaves default horizontal options, as the street autocomplete does
            // inside its grid column.
            if (fillAndExpand)
            {
                layout.HorizontalOptions = LayoutOptions.FillAndExpand;
            }
            layout.SetBinding(SfTextInputLayout.HintProperty, hintPath);
            return layout;
        }

        /// <summary>
        /// Visibility follows enabledPath, so a custom field that is not enabled takes no space in
        /// the stack.
        /// </summary>
        private static SfTextInputLayout CreateUserDefinedLayout(string hintPath, string enabledPath, View inputView)
        {
            var layout = CreateInputLayout(hintPath, inputView);
            layout.Margin = new Thickness(10, 0);
            layout.SetBinding(IsVisibleProperty, enabledPath);
            return layout;
        }

        /// <summary>
        /// Every editor made here is capped at 50 characters and bound before it is returned;
        /// callers may pass a one-way or two-way binding.
        /// </summary>
        private static Editor CreateEditor(BindingBase textBinding)
        {
            var editor = new Editor
            {
                MaxLength = 50,
                TextColor = Color.White
            };
            // The binding's own mode sets the direction: TwoWayBinding results write back on each
            // keystroke, while a plain Binding keeps the property's default mode.
            editor.SetBinding(Editor.TextProperty, textBinding);
            return editor;
        }

        /// <summary>
        /// A null styleId is allowed, as the tax status border passes.
        /// </summary>
        private static SfBorder CreateBorder(string styleId)
        {
            // Gives the address, delivery-zone and tax panels the same margin, padding, white
            // outline and 8-unit corners.
            return new SfBorder
            {
                StyleId = styleId,
                Margin = new Thickness(10, 0),
                Padding = new Thickness(10),
                BackgroundColor = Color.Transparent,
                BorderColor = Color.White,
                CornerRadius = new Thickness(8)
            };
        }

        /// <summary>
        /// Builds the binding through BindingExtension so UpdateSourceEventName can be set;
        /// "PropertyChanged" pushes each keystroke to the source instead of waiting for focus loss.
        /// </summary>
        private static BindingBase TwoWayBinding(string path, object source = null)
        {
            // A null source leaves the path resolving against BindingContext; the street box
            // passes the page, so its path begins with BindingContext.
            var binding = new BindingExtension
            {
                Path = path,
                Mode = BindingMode.TwoWay,
                UpdateSourceEventName = "PropertyChanged",
                Source = source
            };
            // ProvideValue is given a null service provider, so this relies on BindingExtension
            // not needing one for a plain path binding.
            return ((IMarkupExtension<BindingBase>)binding).ProvideValue(null);
        }
    }
}
