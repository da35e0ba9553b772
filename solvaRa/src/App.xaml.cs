using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace solvaRa
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class App : Application
    {
        public App()
        {
            InitializeComponent();

            MainPage = new AppShell();
        }
    }
}
