// Stand-in for Xamarin.Essentials.Preferences: the device's shared preferences, kept here in a
// JSON file (WELSANEX_PREFERENCES, else preferences.json in the user's local application data).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text.Json;

namespace Xamarin.Essentials
{
    /// <summary>
    /// Only string, bool and int values can be stored here, all in one file with no shared name;
    /// Xamarin.Essentials Preferences also takes double, float, long and DateTime, accepts a
    /// sharedName on each call and has Clear.
    /// </summary>
    public static class Preferences
    {
        private static readonly object gate = new object();

        public static string FilePath =>
            Environment.GetEnvironmentVariable("WELSANEX_PREFERENCES") is string p && p.Length > 0
                ? p
                : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Welsanex", "preferences.json");

        private static Dictionary<string, string> Load()
        {
            if (!File.Exists(FilePath)) return new Dictionary<string, string>();
            return JsonSerializer.Deserialize<Dictionary<string, string>>(File.ReadAllText(FilePath)) ?? new Dictionary<string, string>();
        }

        private static string Read(string key)
        {
            lock (gate) { return Load().TryGetValue(key, out var v) ? v : null; }
        }

        private static void Write(string key, string value)
        {
            lock (gate)
            {
                var all = Load();
                if (value == null) all.Remove(key); else all[key] = value;
                Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
                File.WriteAllText(FilePath, JsonSerializer.Serialize(all));
            }
        }

        public static string Get(string key, string defaultValue) => Read(key) ?? defaultValue;
        public static bool Get(string key, bool defaultValue) => Read(key) is string v ? bool.Parse(v) : defaultValue;
        public static int Get(string key, int defaultValue) => Read(key) is string v ? int.Parse(v) : defaultValue;
        public static void Set(string key, string value) => Write(key, value);
        public static void Set(string key, bool value) => Write(key, value.ToString());
        public static void Set(string key, int value) => Write(key, value.ToString());
        public static bool ContainsKey(string key) => Read(key) != null;
        public static void Remove(string key) => Write(key, null);
    }
}
