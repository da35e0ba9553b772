// Stands in for ZXing.Net.Mobile.Forms.ZXingBarcodeImageView: the barcode image is drawn by the served ZXing.Net.
using System.Drawing.Imaging;
using System.IO;
using Xamarin.Forms;
using ZXing.Common;

namespace ZXing.Net.Mobile.Forms
{
    /// <summary>
    /// Redraws on each change of format, value or options: ZXing.Net's BarcodeWriter renders the
    /// value to PNG bytes that become the image's source; a null or empty value leaves no image.
    /// </summary>
    public class ZXingBarcodeImageView : Image
    {
        public static readonly BindableProperty BarcodeFormatProperty = BindableProperty.Create(nameof(BarcodeFormat), typeof(BarcodeFormat), typeof(ZXingBarcodeImageView), BarcodeFormat.QR_CODE, propertyChanged: Redraw);

        public static readonly BindableProperty BarcodeValueProperty = BindableProperty.Create(nameof(BarcodeValue), typeof(string), typeof(ZXingBarcodeImageView), "", propertyChanged: Redraw);

        public static readonly BindableProperty BarcodeOptionsProperty = BindableProperty.Create(nameof(BarcodeOptions), typeof(EncodingOptions), typeof(ZXingBarcodeImageView), new EncodingOptions { Width = 300, Height = 300 }, propertyChanged: Redraw);

        public BarcodeFormat BarcodeFormat
        {
            get => (BarcodeFormat)GetValue(BarcodeFormatProperty);
            set => SetValue(BarcodeFormatProperty, value);
        }

        public string BarcodeValue
        {
            get => (string)GetValue(BarcodeValueProperty);
            set => SetValue(BarcodeValueProperty, value);
        }

        public EncodingOptions BarcodeOptions
        {
            get => (EncodingOptions)GetValue(BarcodeOptionsProperty);
            set => SetValue(BarcodeOptionsProperty, value);
        }

        static void Redraw(BindableObject bindable, object oldValue, object newValue)
        {
            ZXingBarcodeImageView view = (ZXingBarcodeImageView)bindable;
            if (string.IsNullOrEmpty(view.BarcodeValue))
            {
                view.Source = null;
                return;
            }
            BarcodeWriter writer = new BarcodeWriter { Format = view.BarcodeFormat, Options = view.BarcodeOptions };
            MemoryStream png = new MemoryStream();
            using (var bitmap = writer.Write(view.BarcodeValue))
            {
                bitmap.Save(png, ImageFormat.Png);
            }
            byte[] pngBytes = png.ToArray();
            view.Source = ImageSource.FromStream(() => new MemoryStream(pngBytes));
        }
    }
}
