// Stands in for Xamarin.Essentials.AppInfo (the installed app's package name and build): read from the program that runs the app.
using System.Reflection;

namespace Xamarin.Essentials
{
    public static class AppInfo
    {
        static AssemblyName EntryAssemblyName => (Assembly.GetEntryAssembly() ?? typeof(AppInfo).Assembly).GetName();

        public static string PackageName => EntryAssemblyName.Name;

        public static string BuildString => EntryAssemblyName.Version.Build.ToString();
    }
}
