/*
 * Renders a button with the Google Pay drawable as its native background, leaving text and click
 * handling to the base renderer.
 */
using Android.Content;
using Android.Gms.Wallet;
using Android.OS;
using Android.Util;
using AndroidX.Core.Content;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;

namespace solvaRa.Droid
{
    class myGoogleButtonPayRender : ButtonRenderer
    {
        Context localContext;
        public myGoogleButtonPayRender(Context context) : base(context)
        {
            localContext = context;
        }

        protected override void OnElementChanged(ElementChangedEventArgs<Button> e)
          {
          base.OnElementChanged(e);

        // Control exists only after base.OnElementChanged creates the native view.
        if (Control != null)
        {
            
            Control.Background = ContextCompat.GetDrawable(Context, Resource.Drawable.googlepayButton_Google_V2);
        }
     
    }
}
}
