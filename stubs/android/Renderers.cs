// Stands in for Xamarin.Forms.Platform.Android's renderer bases that the app's renderers derive from. The phone stand-in draws
// pages as text (stubs/android/host), so no renderer is called on to draw; these hand back plain Android views.
using System.ComponentModel;
using Android.Content;
using AView = Android.Views.View;
using AViewGroup = Android.Views.ViewGroup;

namespace Xamarin.Forms.Platform.Android
{
    public class ElementChangedEventArgs<TElement> : System.EventArgs where TElement : Element
    {
        public ElementChangedEventArgs(TElement oldElement, TElement newElement)
        {
            OldElement = oldElement;
            NewElement = newElement;
        }

        public TElement OldElement { get; }

        public TElement NewElement { get; }
    }

    public class ViewCellRenderer
    {
        protected virtual AView GetCellCore(Cell item, AView convertView, AViewGroup parent, Context context) => convertView ?? new AViewGroup();

        protected virtual void OnCellPropertyChanged(object sender, PropertyChangedEventArgs args)
        {
        }
    }

    public class ButtonRenderer : AViewGroup
    {
        public ButtonRenderer(Context context)
        {
            Context = context;
        }

        public Context Context { get; }

        public Button Element { get; private set; }

        protected AView Control { get; private set; }

        protected virtual void OnElementChanged(ElementChangedEventArgs<Button> e)
        {
            Element = e.NewElement;
            Control = e.NewElement == null ? null : new AView();
        }
    }

    public static class ColorExtensions
    {
        public static global::Android.Graphics.Color ToAndroid(this Color color) =>
            new global::Android.Graphics.Color((int)(color.R * 255), (int)(color.G * 255), (int)(color.B * 255), (int)(color.A * 255));
    }
}
