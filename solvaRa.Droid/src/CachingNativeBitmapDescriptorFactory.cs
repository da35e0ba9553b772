/*
 * Converts map bitmap descriptors to native Android ones, caching each result by descriptor Id so
 * markers sharing an Id reuse one native descriptor. Descriptors with a null or empty Id skip the
 * cache and go straight to the library's default factory.
 */
using Android.Gms.Maps.Model;
using Android.Graphics;
using Java.Lang;
using System;
using System.Collections.Concurrent;
using Exception = System.Exception;

namespace solvaRa.Droid
{
    public sealed class CachingNativeBitmapDescriptorFactory : Xamarin.Forms.GoogleMaps.Android.Factories.IBitmapDescriptorFactory
    {
        /// <summary>
        /// Entries are never removed, so the cache keeps one native descriptor per distinct Id for
        /// as long as this factory lives.
        /// </summary>
        readonly ConcurrentDictionary<string, BitmapDescriptor> _cache = new ConcurrentDictionary<string, BitmapDescriptor>();

        public BitmapDescriptor ToNative(Xamarin.Forms.GoogleMaps.BitmapDescriptor descriptor)
        {
            var defaultFactory = Xamarin.Forms.GoogleMaps.Android.Factories.DefaultBitmapDescriptorFactory.Instance;

            if (!string.IsNullOrEmpty(descriptor.Id))
            {
                // If two threads ask for a new Id at once, the value factory may run for both, but
                // only one result is stored and returned to both.
                var bitmapDescriptor = _cache.GetOrAdd(descriptor.Id, (key) =>
                {
                    return defaultFactory.ToNative(descriptor);
                });

                return bitmapDescriptor;
            }

            return defaultFactory.ToNative(descriptor);
        }
    }
}
