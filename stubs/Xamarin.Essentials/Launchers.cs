// Stands in for Xamarin.Essentials' Browser, Map and Sms (the phone's browser, map and messaging apps): each prints what it would open.
using System;
using System.Threading.Tasks;

namespace Xamarin.Essentials
{
    public enum BrowserLaunchMode
    {
        SystemPreferred,
        External
    }

    public static class Browser
    {
        public static Task OpenAsync(string uri, BrowserLaunchMode launchMode)
        {
            // The URI is only written to the console, where Xamarin.Essentials would open it in a
            // browser.
            Console.WriteLine("Browser (" + launchMode + "): " + uri);
            return Task.CompletedTask;
        }
    }

    public class Placemark
    {
        public string CountryName { get; set; }
        public string AdminArea { get; set; }
        public string Thoroughfare { get; set; }
        public string Locality { get; set; }
        public string PostalCode { get; set; }
    }

    public class MapLaunchOptions
    {
        public string Name { get; set; }
    }

    public static class Map
    {
        public static Task OpenAsync(Placemark placemark, MapLaunchOptions options)
        {
            Console.WriteLine("Map: " + options.Name + ", " + placemark.Thoroughfare + ", " + placemark.Locality + ", " + placemark.AdminArea + " " + placemark.PostalCode + ", " + placemark.CountryName);
            return Task.CompletedTask;
        }
    }

    public class SmsMessage
    {
        public SmsMessage(string body, string recipient)
        {
            Body = body;
            Recipient = recipient;
        }

        public string Body { get; set; }
        public string Recipient { get; set; }
    }

    public static class Sms
    {
        public static Task ComposeAsync(SmsMessage message)
        {
            // The message is only printed, where Xamarin.Essentials would open the messaging app
            // with it filled in.
            Console.WriteLine("Sms to '" + message.Recipient + "': " + message.Body);
            return Task.CompletedTask;
        }
    }

    public class FeatureNotSupportedException : NotSupportedException
    {
    }
}
