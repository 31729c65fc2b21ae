// Stand-in for ZXing.Net.Mobile.Forms.ZXingScannerView (the camera scanner view, not served here;
// there is no camera). The camera is a device: a barcode typed into the view's entry, or handed to
// Scan by the host, is taken as a scan while IsScanning and IsAnalyzing are on, and raises
// OnScanResult with a ZXing.Result (ZXing.Net) that carries its text.
using Xamarin.Forms;

namespace ZXing.Net.Mobile.Forms
{
    public class ZXingScannerView : ContentView
    {
        public delegate void ScanResultDelegate(Result result);

        private readonly Entry _barcodeEntry = new Entry { Placeholder = "Barcode" };

        public static readonly BindableProperty IsScanningProperty =
            BindableProperty.Create(nameof(IsScanning), typeof(bool), typeof(ZXingScannerView), false);
        public static readonly BindableProperty IsAnalyzingProperty =
            BindableProperty.Create(nameof(IsAnalyzing), typeof(bool), typeof(ZXingScannerView), true);

        public event ScanResultDelegate OnScanResult;

        public ZXingScannerView()
        {
            _barcodeEntry.Completed += (s, e) =>
            {
                Scan(_barcodeEntry.Text);
                _barcodeEntry.Text = null;
            };
            Content = _barcodeEntry;
        }

        public bool IsScanning { get => (bool)GetValue(IsScanningProperty); set => SetValue(IsScanningProperty, value); }
        public bool IsAnalyzing { get => (bool)GetValue(IsAnalyzingProperty); set => SetValue(IsAnalyzingProperty, value); }

        /// <summary>Takes the barcode text as one scan of the camera.</summary>
        public bool Scan(string barcodeText)
        {
            if (!IsScanning || !IsAnalyzing || string.IsNullOrEmpty(barcodeText)) return false;
            OnScanResult?.Invoke(new Result(barcodeText, null, null, BarcodeFormat.All_1D));
            return true;
        }
    }
}
