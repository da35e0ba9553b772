// Stands in for Android's Android.Widget (Mono.Android): a toast is written on the phone's screen, which is standard output.
using System;
using Android.Content;
using Android.Views;

namespace Android.Widget
{
    public enum ToastLength
    {
        Short = 0,
        Long = 1
    }

    public class Toast
    {
        readonly string text;

        Toast(string initText)
        {
            text = initText;
        }

        public static Toast MakeText(Context context, string text, ToastLength duration) => new Toast(text);

        public void Show()
        {
            Console.WriteLine("(toast) " + text);
        }
    }

    public class GridLayout : ViewGroup
    {
    }
}
