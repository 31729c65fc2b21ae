namespace LanviVel.Views.BarcodeScanner { partial class BarcodeScannerPage { void zxing_OnScanResult(ZXing.Result r) { } } }
namespace LanviVel.Views.CreditCards { partial class CreditCardsOrderSummaryView { void DebugModeCommand_Clicked(object s, System.EventArgs e) { } void OnTipGratuityIndex_SelectionChanged(object s, Syncfusion.XForms.Buttons.SelectionChangedEventArgs e) { } }
  public class CreditCardsMainButtonsView : Xamarin.Forms.ContentView { } public class CreditCardsResponseView_Phone : Xamarin.Forms.ContentView { } }
namespace LanviVel.Views.CustomerInfo { partial class CustomerInfoFieldsPage_Phone { void FirstNumberInputButton_Clicked(object s, System.EventArgs e) { } } }
namespace LanviVel.Views.Login { partial class SettingsEditor { void SegmentedControl_SelectedIndexChanged(object s, Syncfusion.XForms.Buttons.SelectionChangedEventArgs e) { } } }
namespace LanviVel.Views.OrderEntry { partial class OrderItemView { void QtyUpDown_ValueChanged(object s, Syncfusion.SfNumericUpDown.XForms.ValueEventArgs e) { } } public class ButtonsView : Xamarin.Forms.ContentView { } }
namespace LanviVel.Views.OrderEntry.GuestCheck { public class GuestCheckView : Xamarin.Forms.ContentView { } }
namespace LanviVel.Views.SeatingChart { public class SeatingChartTableStatus : Xamarin.Forms.ContentView { } }
namespace LanviVel.Converters { public class IntEqualityMultiButtonColorConverter { } public class EqualsZeroBoolean : Xamarin.Forms.IValueConverter { public object Convert(object v, System.Type t, object p, System.Globalization.CultureInfo c) => v; public object ConvertBack(object v, System.Type t, object p, System.Globalization.CultureInfo c) => v; } }
