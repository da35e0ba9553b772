using System;
using Xamarin.Forms;

namespace solvaRa.Views
{
    // Holds one view and scales it up and back with a two-finger pinch, about the point pinched.
    public class PinchToZoomContainer : ContentView
    {
        public PinchToZoomContainer()
        {
            var pinchGestureRecognizer = new PinchGestureRecognizer();
            pinchGestureRecognizer.PinchUpdated += PinchGestureRecognizer_PinchUpdated;
            GestureRecognizers.Add(pinchGestureRecognizer);
        }

        private void PinchGestureRecognizer_PinchUpdated(object sender, PinchGestureUpdatedEventArgs e)
        {
            if (e.Status == GestureStatus.Started)
            {
                Content.AnchorX = e.ScaleOrigin.X;
                Content.AnchorY = e.ScaleOrigin.Y;
            }
            else if (e.Status == GestureStatus.Running)
            {
                // e.Scale is the change since the last update; the picture never shrinks below its own size.
                Content.Scale = Math.Max(1, Content.Scale * e.Scale);
            }
        }
    }
}
