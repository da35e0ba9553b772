// Stands in for Google Maps (Xamarin.GooglePlayServices.Maps) and Xamarin.Forms.GoogleMaps(.Android): the map's marker images and the
// maps set-up. No map is drawn on this phone; a native marker image keeps the id of the Forms one it was made from.
using Android.App;
using Android.OS;
using Xamarin.Forms.GoogleMaps.Android;

namespace Android.Gms.Maps.Model
{
    public sealed class BitmapDescriptor
    {
        internal BitmapDescriptor(string initId)
        {
            Id = initId;
        }

        internal string Id { get; }
    }
}

namespace Xamarin.Forms.GoogleMaps
{
    public sealed class BitmapDescriptor
    {
        public string Id { get; }
    }
}

namespace Xamarin.Forms.GoogleMaps.Android
{
    public sealed class PlatformConfig
    {
        public Factories.IBitmapDescriptorFactory BitmapDescriptorFactory { get; set; }
    }
}

namespace Xamarin.Forms.GoogleMaps.Android.Factories
{
    public interface IBitmapDescriptorFactory
    {
        global::Android.Gms.Maps.Model.BitmapDescriptor ToNative(BitmapDescriptor descriptor);
    }

    public sealed class DefaultBitmapDescriptorFactory : IBitmapDescriptorFactory
    {
        public static DefaultBitmapDescriptorFactory Instance { get; } = new DefaultBitmapDescriptorFactory();

        public global::Android.Gms.Maps.Model.BitmapDescriptor ToNative(BitmapDescriptor descriptor) => new global::Android.Gms.Maps.Model.BitmapDescriptor(descriptor.Id);
    }
}

namespace Xamarin
{
    public static class FormsGoogleMaps
    {
        // The configuration the maps renderer would use.
        internal static PlatformConfig Config { get; private set; }

        public static void Init(Activity activity, Bundle bundle, PlatformConfig config)
        {
            Config = config;
        }
    }
}
