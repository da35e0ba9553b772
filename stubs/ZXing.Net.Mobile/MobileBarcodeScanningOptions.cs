// Stands in for ZXing.Mobile.MobileBarcodeScanningOptions (the camera scanner's options; the typed code needs none).
namespace ZXing.Mobile
{
    public class MobileBarcodeScanningOptions
    {
    }
}
