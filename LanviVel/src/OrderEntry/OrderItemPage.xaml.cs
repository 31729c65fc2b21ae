/*
 * Static helpers that read and write OrderEntryViewModel values for this page. Each getter returns
 * a pair: the value, plus a flag that is true only when the object holding the value was present.
 * Each setter does nothing when that object is missing. Each context method returns the object
 * that owns the property. Guest name and item notes are reached through the view model's
 * SelectedOrderItem, so they resolve to nothing while no order item is selected.
 */
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;

namespace LanviVel.Views.OrderEntry;

public partial class OrderItemView : ContentPage
{
    #region Properties like Observables

    #region ChangeQuantityLineItemDiscountAmountError
    /// <summary>
    /// A null view model returns default, which is (false, false), so the flag tells a real false
    /// apart from an unresolved value.
    /// </summary>
    private static (bool, bool) ChangeQuantityLineItemDiscountAmountError_Get(OrderEntryViewModel e) 
        => e != null ? (e.ChangeQuantityLineItemDiscountAmountError, true) : default; 
    /// <summary>
    /// A missing view model drops the write instead of throwing.
    /// </summary>
    private static void ChangeQuantityLineItemDiscountAmountError_Set(OrderEntryViewModel e, bool r) { if(e != null) e.ChangeQuantityLineItemDiscountAmountError = r; }
    private static object ChangeQuantityLineItemDiscountAmountError_Context(OrderEntryViewModel e) => e;
    #endregion

    #region ChangeQuantityLineItemDiscountAmountPercent
    /// <summary>
    /// Returns (null, false) when the view model is null.
    /// </summary>
    private static (string, bool) ChangeQuantityLineItemDiscountAmountPercent_Get(OrderEntryViewModel e) 
        => e != null ? (e.ChangeQuantityLineItemDiscountAmountPercent, true) : default; 
    private static void ChangeQuantityLineItemDiscountAmountPercent_Set(OrderEntryViewModel e, string r) { if(e != null) e.ChangeQuantityLineItemDiscountAmountPercent = r; }
    private static object ChangeQuantityLineItemDiscountAmountPercent_Context(OrderEntryViewModel e) => e;
    #endregion

    #region GuestCheckButtonCommand
    private static (System.Windows.Input.ICommand, bool) GuestCheckButtonCommand_Get(OrderEntryViewModel e) 
        => e != null ? (e.GuestCheckButtonCommand, true) : default; 
    #endregion

    #region TT_GUESTNAME
    private static (string, bool) TT_GUESTNAME_Get(OrderEntryViewModel e) 
        => e != null ? (e.TT_GUESTNAME, true) : default; 
    private static object TT_GUESTNAME_Context(OrderEntryViewModel e) => e;
    #endregion

    #region GuestName
    /// <summary>
    /// Returns a value only when both the view model and its SelectedOrderItem are non-null. For
    /// example, a view model with no selected item gives (null, false).
    /// </summary>
    private static (string, bool) GuestName_Get(OrderEntryViewModel e) 
        => e?.SelectedOrderItem is { } item ? (item.GuestName, true) : default; 
    /// <summary>
    /// The selected item is read once into a local, so the null check and the assignment act on the
    /// same instance.
    /// </summary>
    private static void GuestName_Set(OrderEntryViewModel e, string r) { var selectedOrderItem = e?.SelectedOrderItem; if(selectedOrderItem != null) selectedOrderItem.GuestName = r; }
    private static object GuestName_ViewModelContext(OrderEntryViewModel e) => e;
    /// <summary>
    /// Returns the selected item, which owns GuestName, while GuestName_ViewModelContext returns
    /// the view model that holds the selection.
    /// </summary>
    private static object GuestName_Context(OrderEntryViewModel e) => e.SelectedOrderItem;
    #endregion

    #region GuestNameCheckButtonCommand
    private static (System.Windows.Input.ICommand, bool) GuestNameCheckButtonCommand_Get(OrderEntryViewModel e) 
        => e != null ? (e.GuestCheckButtonCommand, true) : default; 
    #endregion

    #region TT_ITEMNOTES
    private static (string, bool) TT_ITEMNOTES_Get(OrderEntryViewModel e) 
        => e != null ? (e.TT_ITEMNOTES, true) : default; 
    private static object TT_ITEMNOTES_Context(OrderEntryViewModel e) => e;
    #endregion

    #region ItemNotes
    private static (string, bool) ItemNotes_Get(OrderEntryViewModel e) 
        => e?.SelectedOrderItem is { } item ? (item.ItemNotes, true) : default; 
    private static void ItemNotes_Set(OrderEntryViewModel e, string r) { var selectedOrderItem = e?.SelectedOrderItem; if(selectedOrderItem != null) selectedOrderItem.ItemNotes = r; }
    private static object ItemNotes_ViewModelContext(OrderEntryViewModel e) => e;
    private static object ItemNotes_Context(OrderEntryViewModel e) => e.SelectedOrderItem;
    #endregion

    #region OnGuestOrItemNoteAddCommand
    private static (System.Windows.Input.ICommand, bool) OnGuestOrItemNoteAddCommand_Get(OrderEntryViewModel e) 
        => e != null ? (e.GuestCheckButtonCommand, true) : default; 
    #endregion

    #endregion
}
