/*
 * Shows a picture with a caption label as one view that raises itemClick when tapped anywhere on
 * it; setData fills the caption, its visibility and the picture from one itemDisplay.
 */
using System;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    // A picture with its caption under it, tapped as one button (raises itemClick).
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class myUserControlImageButton : ContentView
    {
        public event EventHandler itemClick;

        String localImage = "";

        public myUserControlImageButton()
        {
            InitializeComponent();

            var tapGestureRecognizer = new TapGestureRecognizer();
            // The sender handed on is this control rather than the gesture recognizer, so a
            // handler can tell which button fired; with no subscriber the tap does nothing.
            tapGestureRecognizer.Tapped += (s, e) => itemClick?.Invoke(this, e);
            this.GestureRecognizers.Add(tapGestureRecognizer);
        }

        public String Text
        {
            get { return lblText.Text; }
            set { lblText.Text = value; }
        }

        public String Image
        {
            get { return localImage; }
            set
            {
                localImage = value;
                img.Source = value;
            }
        }

        public void setData(itemDisplay initItemDisplay)
        {
            Text = initItemDisplay.vText;
            lblText.IsVisible = initItemDisplay.vIsShowText;
            Image = initItemDisplay.vUrlImage;
        }
    }
}
