// Stands in for AndroidX.Core (Xamarin.AndroidX.Core): drawables loaded by resource id and the notification helper class.
using Android.Content;
using Android.Graphics.Drawables;

namespace AndroidX.Core.Content
{
    public static class ContextCompat
    {
        public static Drawable GetDrawable(Context context, int id) => new Drawable(id);
    }
}

namespace AndroidX.Core.App
{
    public class NotificationCompat
    {
    }
}
