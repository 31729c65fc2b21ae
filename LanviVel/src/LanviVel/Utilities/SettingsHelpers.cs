/*
 * Builds the data-service and update-server addresses from two stored preferences, host and port.
 * The first time either is read empty, a default is written back, so later reads return the stored
 * value. Every member catches exceptions, reports them to Crashes and returns a fallback instead
 * of throwing.
 */
using System;
using Microsoft.AppCenter.Crashes;
using Xamarin.Essentials;

namespace LanviVel.Utilities;

public static class SettingsHelpers
{
    public static string BaseAddress()
    {
        try
        {
            return "http://" + Ip() + ":" + Port() + "/api/";
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return "http://192.168.1.2:765/api/";
        }
    }

    public static string Ip()
    {
        try
        {
            // Only an empty value counts as unset; whitespace is kept as it is.
            var ip = Preferences.Get("DataServiceIp", "");
            if (string.IsNullOrEmpty(ip))
            {
                ip = "192.168.1.x";
                SaveSetting("DataServiceIp", ip);
            }

            return ip;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return "192.168.1.x";
        }
    }

    public static string Port()
    {
        try
        {
            var port = Preferences.Get("DataServicePort", "");
            if (string.IsNullOrEmpty(port))
            {
                port = "765";
                SaveSetting("DataServicePort", port);
            }

            return port;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return "765";
        }
    }

    /// <summary>
    /// Where the new-release check asks (setting UpdateServer); without one, the data service's machine.
    /// </summary>
    public static string UpdateServer()
    {
        try
        {
            // The default is built (calling Ip and Port, which may save their defaults) even when
            // UpdateServer is already stored.
            return Preferences.Get("UpdateServer", "http://" + Ip() + ":" + Port() + "/");
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            return "http://" + Ip() + ":" + Port() + "/";
        }
    }

    public static void SaveSetting(string key, string value)
    {
        try
        {
            // A failed save is only logged, so callers still return the default they passed in.
            Preferences.Set(key, value);
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }
    }
}
