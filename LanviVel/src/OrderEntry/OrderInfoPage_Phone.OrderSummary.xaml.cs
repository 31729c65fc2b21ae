/*
 * Builds the phone order-summary view in code: a vertical stack of labels, a list of order types,
 * two buttons and an order-name entry, each tied by binding path to whatever binding context the
 * page supplies. Nothing is read while the layout is built. Every binding resolves when the
 * context is set or changes, so the returned view can be built before the view model exists.
 * CreateBoundLabel supplies the plain text labels.
 */
using Syncfusion.SfNumericTextBox.XForms;
using Xamarin.Forms;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.CommunityToolkit.Extensions;
using NormeVia.ViewModels.Base;

namespace LanviVel.Views.OrderEntry
{
    public partial class OrderInfoPage_Phone : ContentPage
    {
        /// <summary>
        /// These are binding paths, not resource keys. They are resolved against the binding
        /// context to colour the controls, so the view model must expose these nested properties.
        /// </summary>
        private const string DarkThemePath = "AppTheme.AppThemeDark";
        private const string LightThemePath = "AppTheme.AppThemeLight";

        private View BuildOrderInfoLayout()
        {
            var layout = new StackLayout();

            var orderSummaryLabel = CreateBoundLabel("TT_ORDERSUMMARY");
            orderSummaryLabel.SetBinding(Label.TextColorProperty, DarkThemePath);
            layout.Children.Add(orderSummaryLabel);

            var orderTypeHeaderLabel = CreateBoundLabel("TT_ORDERTYPE");
            orderTypeHeaderLabel.SetBinding(Label.TextColorProperty, DarkThemePath);
            layout.Children.Add(orderTypeHeaderLabel);

            // Kept in a field rather than a local so other members of the page can reach the list
            // after the layout is built.
            cvOrderTypes = new CollectionView();
            cvOrderTypes.SetBinding(ItemsView.ItemsSourceProperty, "OrderTypes");
            cvOrderTypes.SetBinding(VisualElement.BackgroundColorProperty, DarkThemePath);
            layout.Children.Add(cvOrderTypes);

            var changeTableButton = new Button();
            changeTableButton.SetBinding(Button.CommandProperty, "GuestCheckButtonCommand");
            changeTableButton.SetBinding(VisualElement.IsEnabledProperty, "CurrentOrderInfo.ChangeSeatingChartButtonEnabled");
            changeTableButton.SetBinding(Button.TextProperty, "TT_CHANGETABLE");
            changeTableButton.SetBinding(VisualElement.BackgroundColorProperty, DarkThemePath);
            layout.Children.Add(changeTableButton);

            var editCustomerButton = new Button();
            editCustomerButton.SetBinding(Button.CommandProperty, "GuestCheckButtonCommand");
            editCustomerButton.SetBinding(Button.TextProperty, "TT_EDITCUSTOMER");
            layout.Children.Add(editCustomerButton);

            var orderNameEntry = new Entry();
            orderNameEntry.SetBinding(Entry.PlaceholderProperty, "TT_ORDERNAME");
            // TwoWay writes each edit straight back to CurrentOrderInfo.CustomerName. The return
            // command runs only when the user submits the entry.
            orderNameEntry.SetBinding(Entry.TextProperty, "CurrentOrderInfo.CustomerName", BindingMode.TwoWay);
            orderNameEntry.SetBinding(Entry.TextColorProperty, LightThemePath);
            orderNameEntry.SetBinding(Entry.ReturnCommandProperty, "UpdateCustomerNameCommand");
            layout.Children.Add(orderNameEntry);

            // From here the labels come in header and value pairs. The StackLayout shows children
            // in the order they are added, so each header sits directly above its value.
            layout.Children.Add(CreateBoundLabel("TT_ORDERTYPE"));
            layout.Children.Add(CreateBoundLabel("CurrentOrderInfo.OrderType.OrderType1"));

            layout.Children.Add(CreateBoundLabel("TT_ORDERID"));
            layout.Children.Add(CreateBoundLabel("CurrentOrderInfo.OrderIdText"));

            layout.Children.Add(CreateBoundLabel("TT_SERVER"));
            layout.Children.Add(CreateBoundLabel("CurrentUser.NameFirstLastInitial"));

            layout.Children.Add(CreateBoundLabel("TT_TIMESTARTED"));
            layout.Children.Add(CreateBoundLabel("CurrentOrderInfo.TimeDateStamp"));

            layout.Children.Add(CreateBoundLabel("TT_TABLE"));
            layout.Children.Add(CreateBoundLabel("CurrentOrderInfo.SeatingChartText"));

            layout.Children.Add(CreateBoundLabel("TT_CUSTOMERINFORMATION"));
            layout.Children.Add(CreateBoundLabel("TT_CUSTOMER"));

            return layout;
        }

        /// <summary>
        /// Binds Text with the property's default mode and no explicit source, so the path is
        /// looked up on the inherited binding context. A path that does not resolve leaves the
        /// label empty rather than throwing.
        /// </summary>
        private static Label CreateBoundLabel(string path)
        {
            var label = new Label();
            label.SetBinding(Label.TextProperty, path);
            return label;
        }
    }
}
