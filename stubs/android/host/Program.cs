// Stands in for the phone the app is installed on: starts the Android head (solvaRa.Droid) as Android does, writes each page on show
// to standard output and takes the user's commands from standard input, one when the screen has settled.
// Usage: AndroidHost.exe [--pref KEY=VALUE]...  (each --pref is put into the app's preferences before it starts)
using System;
using System.Reflection;
using System.Threading;
using Android.OS;

namespace AndroidHost
{
    static class Program
    {
        static int Main(string[] args)
        {
            for (int index = 0; index < args.Length; index++)
            {
                if (args[index] == "--pref" && index + 1 < args.Length && args[index + 1].Contains("="))
                {
                    string[] preference = args[++index].Split(new[] { '=' }, 2);
                    Xamarin.Essentials.Preferences.Set(preference[0], preference[1]);
                }
                else
                {
                    Console.Error.WriteLine("Usage: AndroidHost.exe [--pref KEY=VALUE]...");
                    return 2;
                }
            }

            Phone phone = new Phone();
            phone.Start(Assembly.Load("solvaRa.Droid"));

            // The next command is read once the one before it has settled.
            SemaphoreSlim settled = new SemaphoreSlim(0);
            bool isCommandSettling = true;
            string shownText = null;
            Thread reader = new Thread(() =>
            {
                string command;
                do
                {
                    settled.Wait();
                    command = Console.ReadLine();
                    string postedCommand = command;
                    Looper.MainLooper.Post(() =>
                    {
                        isCommandSettling = true;
                        if (postedCommand == null || !phone.RunCommand(postedCommand))
                        {
                            Looper.MainLooper.Quit();
                        }
                        else if (postedCommand.Trim() == "show")
                        {
                            shownText = null;
                        }
                    });
                }
                while (command != null);
            }) { IsBackground = true };
            reader.Start();

            Looper.MainLooper.Loop(() =>
            {
                string screenText = phone.Screen.Text;
                if (screenText != shownText)
                {
                    Console.Write(screenText);
                    shownText = screenText;
                }
                if (isCommandSettling)
                {
                    isCommandSettling = false;
                    settled.Release();
                }
            }, phone.QuietPeriod);
            return 0;
        }
    }
}
