/*
 * Binds the order view's item action buttons to binding-context properties by string path, so
 * their command, enabled state, visibility, label and colour follow the view model. Four buttons
 * share the guest-check command; permission flags gate enabling and separate flags gate
 * visibility.
 */
using Syncfusion.XForms.Buttons;
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry
{
    public partial class OrderItemView : ContentPage
    {
        /// <summary>
        /// A misspelled path does not throw; the bound property just keeps its default value.
        /// </summary>
        private void BindItemActionButtons()
        {
            btnUndoRemoveItem.SetBinding(SfButton.CommandProperty, "GuestCheckButtonCommand");
            btnUndoRemoveItem.SetBinding(SfButton.IsEnabledProperty, "CurrentUser.CurrentPermission.AllowRemoveItems");
            btnUndoRemoveItem.SetBinding(SfButton.IsVisibleProperty, "RemoveItemUndoButtonVisible");
            btnUndoRemoveItem.SetBinding(SfButton.TextProperty, "TT_UNDOREMOVEITEM");

            btnHoldItem.SetBinding(SfButton.BackgroundColorProperty, "AppTheme.AppThemeDark");
            btnHoldItem.SetBinding(SfButton.CommandProperty, "GuestCheckButtonCommand");
            // Hold and its undo share one permission, but separate visibility flags let the view
            // model choose which of the two shows.
            btnHoldItem.SetBinding(SfButton.IsEnabledProperty, "CurrentUser.CurrentPermission.AllowHold");
            btnHoldItem.SetBinding(SfButton.IsVisibleProperty, "ChangeQuantityHoldItemVisible");
            btnHoldItem.SetBinding(SfButton.TextProperty, "TT_HOLDITEM");

            btnHoldItemUndo.SetBinding(SfButton.CommandProperty, "GuestCheckButtonCommand");
            btnHoldItemUndo.SetBinding(SfButton.IsEnabledProperty, "CurrentUser.CurrentPermission.AllowHold");
            btnHoldItemUndo.SetBinding(SfButton.IsVisibleProperty, "ChangeQuantityHoldItemUndoVisible");
            btnHoldItemUndo.SetBinding(SfButton.TextProperty, "TT_SENDTOPREP");

            btnShowModifiers.SetBinding(SfButton.BackgroundColorProperty, "AppTheme.AppThemeDark");
            btnShowModifiers.SetBinding(SfButton.CommandProperty, "ShowModifiersCommand");
            btnShowModifiers.SetBinding(SfButton.TextProperty, "TT_SHOWMODIFIERS");

            // Only colour and command are bound; text, visibility and enabled state are not set
            // here.
            btnCompItem.SetBinding(SfButton.BackgroundColorProperty, "AppTheme.AppThemeDark");
            btnCompItem.SetBinding(SfButton.CommandProperty, "GuestCheckButtonCommand");
        }
    }
}
