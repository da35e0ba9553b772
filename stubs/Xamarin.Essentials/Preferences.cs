// Stands in for Xamarin.Essentials.Preferences (the phone's shared preferences): values are kept in a file.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Xamarin.Essentials
{
    /// <summary>
    /// Each value is an item element with key and value attributes in one XML file, not the
    /// platform's own store; every call reads the whole file and every Set rewrites it.
    /// </summary>
    public static class Preferences
    {
        static readonly object fileLock = new object();

        // The file lies in the user's application data folder, under the app's package name.
        static string FilePath => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), AppInfo.PackageName, "preferences.xml");

        public static string Get(string key, string defaultValue) => Read(key) ?? defaultValue;

        public static bool Get(string key, bool defaultValue)
        {
            string value = Read(key);
            return value == null ? defaultValue : bool.Parse(value);
        }

        public static void Set(string key, string value) => Write(key, value);

        public static void Set(string key, bool value) => Write(key, value.ToString(CultureInfo.InvariantCulture));

        static XDocument Load()
        {
            return File.Exists(FilePath) ? XDocument.Load(FilePath) : new XDocument(new XElement("preferences"));
        }

        static XElement Find(XDocument document, string key)
        {
            return document.Root.Elements("item").FirstOrDefault(item => (string)item.Attribute("key") == key);
        }

        static string Read(string key)
        {
            lock (fileLock)
            {
                return (string)Find(Load(), key)?.Attribute("value");
            }
        }

        static void Write(string key, string value)
        {
            lock (fileLock)
            {
                XDocument document = Load();
                XElement item = Find(document, key);
                if (value == null)
                {
                    item?.Remove();
                }
                else if (item == null)
                {
                    document.Root.Add(new XElement("item", new XAttribute("key", key), new XAttribute("value", value)));
                }
                else
                {
                    item.SetAttributeValue("value", value);
                }
                Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
                document.Save(FilePath);
            }
        }
    }
}
