// Stands in for ZXing.Net.Mobile.Forms.ZXingScannerPage (the camera scanner): the page takes a typed code and raises its scan result.
using System;
using Xamarin.Forms;
using ZXing.Mobile;

namespace ZXing.Net.Mobile.Forms
{
    public delegate void ScanResultDelegate(Result result);

    public class ZXingScannerPage : ContentPage
    {
        readonly Entry codeEntry = new Entry { Placeholder = "Type the scanned code" };

        /// <summary>
        /// The scanning options are not read here, unlike ZXing.Net.Mobile, which configures the
        /// camera scanner with them.
        /// </summary>
        public ZXingScannerPage(MobileBarcodeScanningOptions options = null, View customOverlay = null)
        {
            IsScanning = true;
            Button scanButton = new Button { Text = "Scan" };
            scanButton.Clicked += (sender, e) => Scan(codeEntry.Text ?? "");
            StackLayout layout = new StackLayout();
            layout.Children.Add(codeEntry);
            layout.Children.Add(scanButton);
            if (customOverlay != null)
            {
                layout.Children.Add(customOverlay);
            }
            Content = layout;
        }

        public event ScanResultDelegate OnScanResult;

        public bool IsScanning { get; set; }

        void Scan(string code)
        {
            if (IsScanning)
            {
                // Each result is reported as QR_CODE with no raw bytes or points, whatever was
                // typed, where the real scanner reports what it decoded.
                OnScanResult?.Invoke(new Result(code, null, null, BarcodeFormat.QR_CODE));
            }
        }
    }
}
