// Stands in for Android's Android.Views (Mono.Android): the activity's window and the views the renderers hand back.
using System.Collections.Generic;
using Android.Graphics;
using Android.Graphics.Drawables;

namespace Android.Views
{
    public enum WindowFeatures
    {
        ActionBar = 8
    }

    public class Window
    {
        readonly HashSet<WindowFeatures> features = new HashSet<WindowFeatures>();

        public bool RequestFeature(WindowFeatures featureId) => features.Add(featureId);
    }

    public class View
    {
        public Drawable Background { get; set; }

        public void SetBackground(Drawable background)
        {
            Background = background;
        }

        public void SetBackgroundColor(Color color)
        {
            Background = new ColorDrawable(color);
        }
    }

    public class ViewGroup : View
    {
    }
}
