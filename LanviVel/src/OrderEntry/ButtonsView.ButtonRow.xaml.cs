/*
 * Builds the order-entry screen's single row of eight SfButtons in a Grid, one per column from 0
 * to 7, and makes that Grid the view's content. Every button takes its text and command through
 * bindings resolved against the view's BindingContext, so the layout holds no order logic.
 * Visibility, enabled state and font size also come from bindings, mixing view-model flags,
 * permission paths and a theme path. InitializeLayout also assigns buttonsView and svButtons for
 * the rest of the class.
 */
using NormeVia.ViewModels.OrderEntry;
using Syncfusion.XForms.Buttons;
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry;

public partial class ButtonsView : ContentView
{
    /// <summary>
    /// Dotted binding path walked from the BindingContext through AppTheme; six buttons bind their
    /// font size to it, while the cancel-order and cancel buttons keep their default size.
    /// </summary>
    private const string FontSizePath = "AppTheme.OrderEntryScreenFunctions";

    /// <summary>
    /// Dotted path through CurrentUser into the current permission; it gates only whether the misc
    /// button is enabled, not whether it is shown.
    /// </summary>
    private const string AllowMiscItemsPath = "CurrentUser.CurrentPermission.AllowMiscItems";

    private void InitializeLayout()
    {
        buttonsView = this;
        svButtons = new Grid();

        var btnCancelOrder = new SfButton();
        // nameof yields only the bare property name, such as "TT_CANCELORDER", so the binding is
        // untyped and resolves against whatever object is set as BindingContext.
        btnCancelOrder.SetBinding(SfButton.TextProperty, nameof(OrderEntryViewModel.TT_CANCELORDER));
        btnCancelOrder.SetBinding(SfButton.CommandProperty,
            nameof(OrderEntryViewModel.XamarinCancelConfirmationCommand));
        // Children.Add takes column then row, so this puts the button at column 0, row 0; each
        // later button takes the next column.
        svButtons.Children.Add(btnCancelOrder, 0, 0);

        var btnReturnToOrder = new SfButton();
        btnReturnToOrder.SetBinding(SfButton.TextProperty, nameof(OrderEntryViewModel.TT_RETURNTOORDER));
        btnReturnToOrder.SetBinding(SfButton.FontSizeProperty, FontSizePath);
        // Return to order, info, misc, add note, gratuity and discount all share
        // GuestCheckButtonCommand; each of the others passes its button's id, as in the column
        // layout, while return to order passes none, so the order stays as it is.
        btnReturnToOrder.SetBinding(SfButton.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
        svButtons.Children.Add(btnReturnToOrder, 1, 0);

        // Only btnInfo is stored in a field; the other buttons are locals, reachable afterwards
        // only through svButtons.Children.
        btnInfo = new SfButton { CommandParameter = "INFO" };
        btnInfo.SetBinding(IsVisibleProperty, nameof(OrderEntryViewModel.InfoButtonVisible));
        btnInfo.SetBinding(SfButton.TextProperty, nameof(OrderEntryViewModel.TT_INFO));
        btnInfo.SetBinding(SfButton.FontSizeProperty, FontSizePath);
        btnInfo.SetBinding(SfButton.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
        svButtons.Children.Add(btnInfo, 2, 0);

        var btnMisc = new SfButton { CommandParameter = "MISC" };
        btnMisc.SetBinding(IsEnabledProperty, AllowMiscItemsPath);
        btnMisc.SetBinding(IsVisibleProperty, nameof(OrderEntryViewModel.MiscButtonVisible));
        btnMisc.SetBinding(SfButton.TextProperty, nameof(OrderEntryViewModel.TT_MISC));
        btnMisc.SetBinding(SfButton.FontSizeProperty, FontSizePath);
        btnMisc.SetBinding(SfButton.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
        svButtons.Children.Add(btnMisc, 3, 0);

        var btnAddNote = new SfButton { CommandParameter = "ADDNOTE" };
        btnAddNote.SetBinding(IsVisibleProperty, nameof(OrderEntryViewModel.AddNoteButtonVisible));
        btnAddNote.SetBinding(SfButton.TextProperty, nameof(OrderEntryViewModel.TT_ADDNOTE));
        btnAddNote.SetBinding(SfButton.FontSizeProperty, FontSizePath);
        btnAddNote.SetBinding(SfButton.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
        svButtons.Children.Add(btnAddNote, 4, 0);

        var btnGratuity = new SfButton { CommandParameter = "ADDGRATUITY" };
        // Unlike misc, the gratuity permission path is written inline rather than taken from a
        // constant.
        btnGratuity.SetBinding(IsEnabledProperty, "CurrentUser.CurrentPermission.OrderEntryScreenGratuityButton");
        btnGratuity.SetBinding(IsVisibleProperty, nameof(OrderEntryViewModel.GratuityButtonVisible));
        btnGratuity.SetBinding(SfButton.TextProperty, nameof(OrderEntryViewModel.TT_GRATUITY));
        btnGratuity.SetBinding(SfButton.FontSizeProperty, FontSizePath);
        btnGratuity.SetBinding(SfButton.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
        svButtons.Children.Add(btnGratuity, 5, 0);

        var btnDiscount = new SfButton { CommandParameter = "DISCOUNT" };
        // Discount's enabled state comes from a view-model property rather than a permission path.
        btnDiscount.SetBinding(IsEnabledProperty, nameof(OrderEntryViewModel.DiscountButtonEnabled));
        btnDiscount.SetBinding(IsVisibleProperty, nameof(OrderEntryViewModel.DiscountButtonVisible));
        btnDiscount.SetBinding(SfButton.TextProperty, nameof(OrderEntryViewModel.TT_DISCOUNT));
        btnDiscount.SetBinding(SfButton.FontSizeProperty, FontSizePath);
        btnDiscount.SetBinding(SfButton.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
        svButtons.Children.Add(btnDiscount, 6, 0);

        var btnCancel = new SfButton();
        // Bound to XamarinCancelCommand, not the confirmation command used by column 0, and it
        // sets no CommandParameter.
        btnCancel.SetBinding(SfButton.CommandProperty, nameof(OrderEntryViewModel.XamarinCancelCommand));
        btnCancel.SetBinding(SfButton.TextProperty, nameof(OrderEntryViewModel.TT_CANCEL));
        svButtons.Children.Add(btnCancel, 7, 0);

        // Assigned only after all eight buttons have been added to the Grid.
        Content = svButtons;
    }
}
