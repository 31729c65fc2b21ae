using System;
using System.Threading.Tasks;
using CommunityToolkit.Mvvm.DependencyInjection;
using CommunityToolkit.Mvvm.Messaging;
using Microsoft.AppCenter.Crashes;
using NormeVia;
using Xamarin.Forms;
using static LormeTia.StandardMessages;

namespace LanviVel.Utilities;

/// <summary>
/// The on-screen keyboard that a view model asks for with DisplayKeyboardMessageInfo: on the
/// tablet a prompt takes the text, and the keyboard view model handles it as its Enter key.
/// </summary>
public static class KeyboardPrompt
{
    public static void Register(Page page)
    {
        WeakReferenceMessenger.Default.Register<DisplayKeyboardMessageInfo>(page, async (r, x) => await Show(page, x));
    }

    private static async Task Show(Page page, DisplayKeyboardMessageInfo message)
    {
        try
        {
            var keyboard = Ioc.Default.GetRequiredService<OnScreenKeyboardViewModel>();
            keyboard.StartOver(message.OnScreenKeyboardType, message.HeaderText, message.ItemNameMaximumLength, message.SelectedItemGUID, message.ExistingText, message.OrderId, message.PrintCustomerReceipt);
            var text = await page.DisplayPromptAsync(keyboard.HeaderText, null, "OK", "Cancel", null, message.ItemNameMaximumLength, null, message.ExistingText);
            if (text == null) return;
            keyboard.ItemName = text;
            await keyboard.KeyboardEnterClicked();
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }
    }
}
