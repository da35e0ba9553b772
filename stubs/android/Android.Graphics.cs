// Stands in for Android's Android.Graphics (Mono.Android): colours and drawables.
namespace Android.Graphics
{
    public struct Color
    {
        public Color(int r, int g, int b, int a)
        {
            R = (byte)r;
            G = (byte)g;
            B = (byte)b;
            A = (byte)a;
        }

        public byte R { get; }
        public byte G { get; }
        public byte B { get; }
        public byte A { get; }
    }
}

namespace Android.Graphics.Drawables
{
    public class Drawable
    {
        internal Drawable(int resourceId)
        {
            ResourceId = resourceId;
        }

        // The resource the drawable was loaded from; 0 for one made in code.
        internal int ResourceId { get; }
    }

    public class ColorDrawable : Drawable
    {
        public ColorDrawable(Color color) : base(0)
        {
            Color = color;
        }

        public Color Color { get; }
    }
}
