/*
 * Builds a credit card transaction confirmation screen whose controls all take their values from a
 * CreditCardsViewModel resolved from the dependency injection container. The constructor loads the
 * XAML and then sets that view model as the binding context. CreateTransactionConfirmationLayout
 * builds the same kind of screen in code as a vertical stack: header labels, an editable charge
 * amount, a void warning block and a two-column grid of transaction details. AddDetailRow fills
 * that grid one row at a time.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LormeTia;
using NormeVia.ViewModels.CreditCards;
using CommunityToolkit.Mvvm.DependencyInjection;

namespace LanviVel.Views.CreditCards
{
    /// <summary>
    /// This screen shows an alert with transaction details that must be confirmed before transaction is posted
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsTransactionConfirmationView : Xamarin.Forms.ContentView
    {
        #region --Object Initialization--

        /// <summary>
        /// Returns a new StackLayout each call, with no source set on any binding, so every path
        /// resolves against the BindingContext the layout inherits once it is placed in the tree.
        /// </summary>
        private View CreateTransactionConfirmationLayout()
        {
            var layout = new StackLayout();

            var topHeader = new Label { FontAttributes = FontAttributes.Bold, TextColor = Color.White };
            // Dotted paths such as this one walk nested properties, reading AppThemeDark from the
            // context's AppTheme object.
            topHeader.SetBinding(VisualElement.BackgroundColorProperty, "AppTheme.AppThemeDark");
            topHeader.SetBinding(Label.TextProperty, nameof(CreditCardsViewModel.IDEntryConfirmationTopHeaderText));
            layout.Children.Add(topHeader);

            var confirmDetails = new Label { TextColor = Color.White };
            confirmDetails.SetBinding(VisualElement.BackgroundColorProperty, "AppTheme.AppThemeDark");
            confirmDetails.SetBinding(Label.TextProperty, "TT_CONFIRMTRANSACTIONDETAILSTOPROCEED");
            layout.Children.Add(confirmDetails);

            var chargeAmountHeader = new Label { TextColor = Color.White };
            chargeAmountHeader.SetBinding(VisualElement.BackgroundColorProperty, "AppTheme.AppThemeDark");
            chargeAmountHeader.SetBinding(Label.TextProperty, nameof(CreditCardsViewModel.ChargeAmountHeaderText));
            layout.Children.Add(chargeAmountHeader);

            var chargeAmount = new Entry { Keyboard = Keyboard.Numeric };
            // While ManagerFunction equals eManagerFunction.Void the entry is disabled; for any
            // other value the trigger lifts its setter and the entry keeps its normal enabled
            // state.
            chargeAmount.Triggers.Add(new DataTrigger(typeof(Entry))
            {
                Binding = new Binding(nameof(CreditCardsViewModel.ManagerFunction)),
                Value = CreditCardsViewModel.eManagerFunction.Void,
                Setters = { new Setter { Property = VisualElement.IsEnabledProperty, Value = false } }
            });
            // TwoWay lets typed digits flow back into ChargeAmountNumberPadText as well as showing
            // the view model's value.
            chargeAmount.SetBinding(Entry.TextProperty, nameof(CreditCardsViewModel.ChargeAmountNumberPadText), BindingMode.TwoWay);
            layout.Children.Add(chargeAmount);

            var voidSaleMessage = new StackLayout();
            // The three labels below sit in one inner stack, so this single binding shows or hides
            // them together.
            voidSaleMessage.SetBinding(VisualElement.IsVisibleProperty, nameof(CreditCardsViewModel.VoidSaleMessageVisible));

            var warning = new Label { FontAttributes = FontAttributes.Bold, TextColor = Color.Red };
            warning.SetBinding(Label.TextProperty, "TT_WARNING");
            voidSaleMessage.Children.Add(warning);

            var verifyAccess = new Label();
            verifyAccess.SetBinding(Label.TextProperty, "TT_VOIDASALEVERIFYACCESSIFWISHRUNSALEAGAIN");
            voidSaleMessage.Children.Add(verifyAccess);

            var notVoidSale = new Label();
            notVoidSale.SetBinding(Label.TextProperty, "TT_NOTVOIDSALEPRESSADDBUTTON");
            voidSaleMessage.Children.Add(notVoidSale);

            layout.Children.Add(voidSaleMessage);

            // The Auto column sizes to the widest caption and the Star column gives the values all
            // remaining width.
            var details = new Grid
            {
                ColumnDefinitions =
                {
                    new ColumnDefinition { Width = GridLength.Auto },
                    new ColumnDefinition { Width = GridLength.Star }
                }
            };

            // Row numbers must run 0, 1, 2 and so on in call order, because each call appends one
            // row definition, so the eighth call adds the eighth row at index 7.
            AddDetailRow(details, 0, "TT_TransactionId", "ActiveCreditCardTransaction.TransactionId");
            AddDetailRow(details, 1, "TT_DATE", "ActiveCreditCardTransaction.TimeDateStamp");
            AddDetailRow(details, 2, "TT_CARDISSUER", "ActiveCreditCardTransaction.CardIssuer");
            AddDetailRow(details, 3, "TT_CARDHOLDER", "ActiveCreditCardTransaction.CardMember");
            AddDetailRow(details, 4, "TT_ACCTNUMBER", "ActiveCreditCardTransaction.AccountNumberText");
            AddDetailRow(details, 5, "TT_BarTabId", "ActiveCreditCardTransaction.BarTabId");
            AddDetailRow(details, 6, "TT_CASHIER", "ActiveCreditCardTransaction.UserName");
            AddDetailRow(details, 7, "TT_ORDERID", "ActiveCreditCardTransaction.OrderId");

            layout.Children.Add(details);

            return layout;
        }

        /// <summary>
        /// Appends one Auto-height row to the grid and places a bold caption in column 0 and its
        /// value in column 1 of the given row, each bound by the path it receives.
        /// </summary>
        private static void AddDetailRow(Grid grid, int row, string captionPath, string valuePath)
        {
            grid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });

            var caption = new Label { FontAttributes = FontAttributes.Bold };
            caption.SetBinding(Label.TextProperty, captionPath);
            grid.Children.Add(caption, 0, row);

            var value = new Label();
            value.SetBinding(Label.TextProperty, valuePath);
            grid.Children.Add(value, 1, row);
        }

        #endregion

        #region -- Properties --

        #endregion

        public CreditCardsTransactionConfirmationView()
        {
            InitializeComponent();
            // GetRequiredService throws if no CreditCardsViewModel is registered, so the container
            // must be configured before this view is created.
            BindingContext = Ioc.Default.GetRequiredService<CreditCardsViewModel>();
        }
    
    }
}
