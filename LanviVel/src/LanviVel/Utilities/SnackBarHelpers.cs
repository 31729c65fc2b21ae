/*
 * Builds Community Toolkit SnackBarOptions from a XamarinSnackBarMessage, with the message text in
 * a 16-point system font, colours mapped from names and a two-second duration. Any error is
 * reported to App Center Crashes and yields null options.
 */
using static LormeTia.StandardMessages;
using System;
using Xamarin.CommunityToolkit.UI.Views.Options;
using Xamarin.Forms;
using Microsoft.AppCenter.Crashes;

namespace LanviVel.Utilities
{
    public class SnackBarHelpers
    {
        public static SnackBarOptions GetSnackBarOptions(XamarinSnackBarMessage message)
        {
            try
            {
                // Text falls back to black and the background to white when the colour name is not
                // recognised.
                var messageOptions = new MessageOptions
                {
                    Foreground = ColorFromString(message.TextColor, Color.Black),
                    Font = Font.SystemFontOfSize(16),
                    Message = message.Text
                };

                var options = new SnackBarOptions
                {
                    MessageOptions = messageOptions,
                    CornerRadius = new Thickness(10, 10, 0, 0),
                    Duration = TimeSpan.FromMilliseconds(2000),
                    BackgroundColor = ColorFromString(message.BackgroundColor, Color.White),
                    IsRtl = false
                };
                return options;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                return null;
            }
        }
        static Xamarin.Forms.Color ColorFromString(string color, Xamarin.Forms.Color defaultColor)
        {
            try
            {
                // Matching is exact and case-sensitive, so "Black" or null falls to the default.
                // For example, "blue" maps to Navy, not Color.Blue.
                switch (color)
                {
                    case "black": return Xamarin.Forms.Color.Black;
                    case "white": return Xamarin.Forms.Color.White;
                    case "red": return Xamarin.Forms.Color.Red;
                    case "yellow": return Xamarin.Forms.Color.Yellow;
                    case "darkgreen": return Color.DarkGreen;
                    case "blue": return Color.Navy;

                    default: return defaultColor;
                }
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                return defaultColor;
            }
        }
    }
}
