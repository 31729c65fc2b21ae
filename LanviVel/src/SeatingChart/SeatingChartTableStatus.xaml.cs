/*
 * Builds the table-status panel: a header with the table's summary, a row of actions, the table's
 * open orders and a block for a table not in use, all bound to the inherited BindingContext. The
 * orders list and the not-in-use block show or hide through TableInUseOrdersListVisible and
 * TableStatusListVisible. The orders list draws each order with CreateOrderTemplate from the
 * class's other partial file.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.SeatingChart
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SeatingChartTableStatus : ContentView
    {
        private ContentView seatingChartTableStatus;
        private CollectionView lvTableInUseOrders;

        public SeatingChartTableStatus()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Builds the layout in code and assigns Content last.
        /// </summary>
        private void InitializeComponent()
        {
            seatingChartTableStatus = this;

            var root = new StackLayout { Spacing = 6 };

            // Header with the table in use and its summary
            var header = new StackLayout { Padding = 10 };
            header.SetBinding(VisualElement.BackgroundColorProperty, "XamarinRoomColor");
            header.Children.Add(CreateLabel("TableInUseText"));
            header.Children.Add(CreateLabel("SelectedTableInfo.TimeStartedText"));
            header.Children.Add(CreateLabel("SelectedTableInfo.OrderCountGuestCountText"));
            header.Children.Add(CreateLabel("SelectedTableInfo.OrdersTotalText"));
            root.Children.Add(header);

            root.Children.Add(CreateLabel("TT_SELECTANACTIONORCHANGETHETABLESTATUSBELOW"));

            // Actions for the table's orders
            var actions = new StackLayout { Padding = 10 };
            actions.SetBinding(VisualElement.BackgroundColorProperty, "XamarinRoomColor");

            var activeOrder = new StackLayout();
            var activeOrderTap = new TapGestureRecognizer();
            activeOrderTap.SetBinding(TapGestureRecognizer.CommandProperty, "MainButtonCommand");
            activeOrderTap.CommandParameter = "vieworders";
            activeOrder.GestureRecognizers.Add(activeOrderTap);
            activeOrder.Children.Add(CreateLabel("TableInUseOrders.Count"));
            activeOrder.Children.Add(CreateLabel("SelectedTableActiveOrder.Order.OrderTotal"));
            actions.Children.Add(activeOrder);

            actions.Children.Add(CreateActionButton("TT_STARTNEW", "startnew"));
            actions.Children.Add(CreateActionButton("TT_RECALL", "recall"));
            actions.Children.Add(CreateActionButton("TT_TRANSFER", "transfer"));
            actions.Children.Add(CreateActionButton("TT_SPLIT", "split"));
            actions.Children.Add(CreateActionButton("TT_COMBINE", "combine"));
            actions.Children.Add(CreateActionButton("TT_VOID", "void"));
            root.Children.Add(actions);

            // List of the orders open on the table
            var inUseOrders = new StackLayout { Padding = 10 };
            inUseOrders.SetBinding(VisualElement.BackgroundColorProperty, "XamarinRoomColor");
            inUseOrders.SetBinding(VisualElement.IsVisibleProperty, "TableInUseOrdersListVisible");
            inUseOrders.Children.Add(CreateLabel("TT_SELECTTHEORDER"));

            lvTableInUseOrders = new CollectionView { SelectionMode = SelectionMode.Single };
            lvTableInUseOrders.SetBinding(ItemsView.ItemsSourceProperty, "TableInUseOrders");
            lvTableInUseOrders.ItemTemplate = CreateOrderTemplate();
            inUseOrders.Children.Add(lvTableInUseOrders);

            inUseOrders.Children.Add(CreateActionButton("TT_STARTNEWORDER", "startnew"));
            root.Children.Add(inUseOrders);

            // Status of a table that is not in use
            var tableStatus = new StackLayout { Padding = 10 };
            tableStatus.SetBinding(VisualElement.BackgroundColorProperty, "XamarinRoomColor");
            tableStatus.SetBinding(VisualElement.IsVisibleProperty, "TableStatusListVisible");
            tableStatus.Children.Add(CreateLabel("TableStatusHeader"));
            tableStatus.Children.Add(CreateLabel("TT_TABLENOTINUSEMESSAGE"));
            root.Children.Add(tableStatus);

            Content = root;
        }

        /// <summary>
        /// Bindings resolve against the inherited BindingContext; paths like TT_STARTNEW are looked
        /// up as properties there, not used as literal text.
        /// </summary>
        private static Label CreateLabel(string textPath)
        {
            var label = new Label();
            label.SetBinding(Label.TextProperty, textPath);
            return label;
        }

        /// <summary>
        /// Every action button binds Command to the same MainButtonCommand; its id tells the
        /// command which button was pressed.
        /// </summary>
        private static Button CreateActionButton(string textPath, string id)
        {
            var button = new Button();
            button.SetBinding(Button.TextProperty, textPath);
            button.SetBinding(Button.CommandProperty, "MainButtonCommand");
            // The id is a fixed string, so the two "startnew" buttons reach the command as one
            // action.
            button.CommandParameter = id;
            return button;
        }
    }
}
