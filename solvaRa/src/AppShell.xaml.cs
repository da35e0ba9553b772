/*
 * Defines the app's Shell, hiding its own navigation bar, then building the content declared in
 * XAML.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace solvaRa
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class AppShell : Shell
    {
        public AppShell()
        {
            // Global Setting
            Shell.SetNavBarIsVisible(this, false); 

            InitializeComponent();
        }
    }
}
