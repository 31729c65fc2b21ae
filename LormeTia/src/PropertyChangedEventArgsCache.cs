/*
 * Holds one PropertyChangedEventArgs per property name, each created once when the class is first
 * used and then shared by every raiser of that name. Sharing one instance works because
 * PropertyChangedEventArgs stores only its name, and PropertyName is read-only. Handlers match on
 * that name with exact, case-sensitive comparison, so each string must equal the raised property's
 * name character for character. The entries are kept in ordinal order, with uppercase before
 * lowercase, which makes a duplicate easy to spot when adding one.
 */
using System.ComponentModel;

namespace LormeTia;

/// <summary>
/// One shared PropertyChangedEventArgs per property name, so the classes that raise
/// PropertyChanged by hand don't allocate a new one on every change.
/// </summary>
internal static class PropertyChangedEventArgsCache
{
    /// <summary>
    /// A field's identifier and its string are the same text. Keeping them equal lets a caller pick
    /// the right instance by the property's own name.
    /// </summary>
    internal static readonly PropertyChangedEventArgs AddTipEnabled = new("AddTipEnabled");
    internal static readonly PropertyChangedEventArgs Address = new("Address");
    internal static readonly PropertyChangedEventArgs AllowDelete = new("AllowDelete");
    internal static readonly PropertyChangedEventArgs Amount = new("Amount");
    internal static readonly PropertyChangedEventArgs AmountText = new("AmountText");
    internal static readonly PropertyChangedEventArgs Archived = new("Archived");
    internal static readonly PropertyChangedEventArgs BarTabId = new("BarTabId");
    internal static readonly PropertyChangedEventArgs ButtonColor = new("ButtonColor");
    /// <summary>
    /// CTroutD and TROUTD are two separate names with separate instances. A handler listening for
    /// one never sees a change raised under the other.
    /// </summary>
    internal static readonly PropertyChangedEventArgs CTroutD = new("CTroutD");
    internal static readonly PropertyChangedEventArgs CallerIDDateTime = new("CallerIDDateTime");
    internal static readonly PropertyChangedEventArgs CallerIDLine = new("CallerIDLine");
    internal static readonly PropertyChangedEventArgs CallerIDLogID = new("CallerIDLogID");
    internal static readonly PropertyChangedEventArgs CallerIDString = new("CallerIDString");
    internal static readonly PropertyChangedEventArgs CallerIdName = new("CallerIdName");
    internal static readonly PropertyChangedEventArgs CallerIdPhone = new("CallerIdPhone");
    internal static readonly PropertyChangedEventArgs CashDrawerId = new("CashDrawerId");
    internal static readonly PropertyChangedEventArgs CashDrawerIdText = new("CashDrawerIdText");
    internal static readonly PropertyChangedEventArgs CashDropID = new("CashDropID");
    internal static readonly PropertyChangedEventArgs CloseTabEnabled = new("CloseTabEnabled");
    internal static readonly PropertyChangedEventArgs Command = new("Command");
    internal static readonly PropertyChangedEventArgs CustomerId = new("CustomerId");
    internal static readonly PropertyChangedEventArgs CustomerName = new("CustomerName");
    internal static readonly PropertyChangedEventArgs DateText = new("DateText");
    /// <summary>
    /// Inside this class the identifier DateTime refers to this field, not System.DateTime. Code
    /// added here that needs the type must qualify it as System.DateTime.
    /// </summary>
    internal static readonly PropertyChangedEventArgs DateTime = new("DateTime");
    internal static readonly PropertyChangedEventArgs DeleteTabEnabled = new("DeleteTabEnabled");
    internal static readonly PropertyChangedEventArgs DeviceIP = new("DeviceIP");
    internal static readonly PropertyChangedEventArgs DevicePort = new("DevicePort");
    internal static readonly PropertyChangedEventArgs DisplayName = new("DisplayName");
    internal static readonly PropertyChangedEventArgs DisplayText = new("DisplayText");
    internal static readonly PropertyChangedEventArgs DrawerReset = new("DrawerReset");
    internal static readonly PropertyChangedEventArgs DrawerResetId = new("DrawerResetId");
    internal static readonly PropertyChangedEventArgs DrawerResetIdText = new("DrawerResetIdText");
    internal static readonly PropertyChangedEventArgs FunctionType = new("FunctionType");
    internal static readonly PropertyChangedEventArgs GeometryGroup = new("GeometryGroup");
    internal static readonly PropertyChangedEventArgs Height = new("Height");
    internal static readonly PropertyChangedEventArgs ImageOnly = new("ImageOnly");
    internal static readonly PropertyChangedEventArgs IsCredit = new("IsCredit");
    internal static readonly PropertyChangedEventArgs IsEnabled = new("IsEnabled");
    internal static readonly PropertyChangedEventArgs IsLoyalty = new("IsLoyalty");
    internal static readonly PropertyChangedEventArgs IsSelected = new("IsSelected");
    internal static readonly PropertyChangedEventArgs IsVisible = new("IsVisible");
    internal static readonly PropertyChangedEventArgs Line = new("Line");
    internal static readonly PropertyChangedEventArgs LineDisplay = new("LineDisplay");
    /// <summary>
    /// LogIDText and LogId differ in case, so they are distinct names. They sort with "ID" before
    /// "Id" because 'D' comes before 'd' in ordinal order.
    /// </summary>
    internal static readonly PropertyChangedEventArgs LogIDText = new("LogIDText");
    internal static readonly PropertyChangedEventArgs LogId = new("LogId");
    internal static readonly PropertyChangedEventArgs ManagerText = new("ManagerText");
    internal static readonly PropertyChangedEventArgs ManualEntry = new("ManualEntry");
    internal static readonly PropertyChangedEventArgs OrderId = new("OrderId");
    internal static readonly PropertyChangedEventArgs PaymentType = new("PaymentType");
    internal static readonly PropertyChangedEventArgs PhoneNumber = new("PhoneNumber");
    internal static readonly PropertyChangedEventArgs PosStationId = new("PosStationId");
    internal static readonly PropertyChangedEventArgs PosStationIdText = new("PosStationIdText");
    internal static readonly PropertyChangedEventArgs PrintEnabled = new("PrintEnabled");
    /// <summary>
    /// REFERENCE, RESULT and SIGNATUREDATA are all uppercase and match only properties spelled that
    /// way. In ordinal order they sort ahead of mixed-case names such as Rectangle.
    /// </summary>
    internal static readonly PropertyChangedEventArgs REFERENCE = new("REFERENCE");
    internal static readonly PropertyChangedEventArgs RESULT = new("RESULT");
    internal static readonly PropertyChangedEventArgs Rectangle = new("Rectangle");
    internal static readonly PropertyChangedEventArgs RefundEnabled = new("RefundEnabled");
    internal static readonly PropertyChangedEventArgs ResetTipEnabled = new("ResetTipEnabled");
    internal static readonly PropertyChangedEventArgs RoomId = new("RoomId");
    internal static readonly PropertyChangedEventArgs SIGNATUREDATA = new("SIGNATUREDATA");
    internal static readonly PropertyChangedEventArgs SeatingChartId = new("SeatingChartId");
    internal static readonly PropertyChangedEventArgs StationDrawerText = new("StationDrawerText");
    internal static readonly PropertyChangedEventArgs TROUTD = new("TROUTD");
    /// <summary>
    /// Generic names such as Text, Value, Command and IsEnabled are shared by every class that
    /// raises them. Each handler still sees its own sender, so sharing the args does not mix up the
    /// sources.
    /// </summary>
    internal static readonly PropertyChangedEventArgs Text = new("Text");
    internal static readonly PropertyChangedEventArgs TimeDateStamp = new("TimeDateStamp");
    internal static readonly PropertyChangedEventArgs TimeDateStampText = new("TimeDateStampText");
    internal static readonly PropertyChangedEventArgs TimeDisplay = new("TimeDisplay");
    internal static readonly PropertyChangedEventArgs UserId = new("UserId");
    internal static readonly PropertyChangedEventArgs UserNameText = new("UserNameText");
    internal static readonly PropertyChangedEventArgs Value = new("Value");
    internal static readonly PropertyChangedEventArgs VoidEnabled = new("VoidEnabled");
    internal static readonly PropertyChangedEventArgs Width = new("Width");
    /// <summary>
    /// X and Y are single-letter property names, kept as they stand.
    /// </summary>
    internal static readonly PropertyChangedEventArgs X = new("X");
    internal static readonly PropertyChangedEventArgs XMLRequest = new("XMLRequest");
    internal static readonly PropertyChangedEventArgs XMLResponse = new("XMLResponse");
    internal static readonly PropertyChangedEventArgs Y = new("Y");
    /// <summary>
    /// These last two entries close the ordinal order. A new name starting with a later character
    /// goes after them.
    /// </summary>
    internal static readonly PropertyChangedEventArgs ZenraRexCreditCardTransactionId = new("ZenraRexCreditCardTransactionId");
    internal static readonly PropertyChangedEventArgs ZenraRexTransactionAmount = new("ZenraRexTransactionAmount");
}
