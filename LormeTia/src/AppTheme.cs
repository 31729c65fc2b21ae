/*
 * Holds a set of theme and branding settings (mostly strings, plus a corner radius and a font
 * size) that notify listeners through INotifyPropertyChanged. Every setter follows one pattern:
 * compare the incoming value with the backing field, return early if they match, otherwise store
 * it and call OnPropertyChanged. A binding or other subscriber therefore sees one PropertyChanged
 * event per real change, carrying that property's name. No order of calls is required, and nothing
 * here checks the values' format or range.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace LormeTia;

/// <summary>
/// Plain settings object with no constructor, so every string starts as null and both numeric
/// settings start at zero until a caller assigns them.
/// </summary>
public class AppTheme : INotifyPropertyChanged
{
    /// <summary>
    /// Backing fields, one per public property; only the matching setter writes to each, so every
    /// change goes through the equality check and the notification.
    /// </summary>
    private string appName;
    private string appThemeDark;
    private string appThemeDarkString;
    private string appThemeLight;
    private string appThemeLightString;
    private string titleBarForeground;
    private string titleBarForegroundString;
    private string backspaceButton;
    private string businessName;
    private string cancelButton;
    private string continueButton;
    private string newOrderBackground;
    private string newOrderButtons;
    private string orderEntryScreenFunctions;
    private string orderEntryScreenSettleButtons;
    private string orderEntryScreenSubmitButton;
    private string transactionBackground;
    private string transactionButtons;
    /// <summary>
    /// Starts at 0.0 and accepts any double, including negative values, since the setter checks
    /// nothing beyond equality.
    /// </summary>
    private double buttonCornerRadius;
    private int menuItemButtonFontSize;

    public string AppName
    {
        get => appName;
        set
        {
            // Ordinal comparison is case-sensitive, so changing "Dark" to "dark" counts as a
            // change and raises the event; null to null counts as equal and raises nothing.
            if (string.Equals(appName, value, StringComparison.Ordinal))
                return;
            appName = value;
            // No name is passed; CallerMemberName makes the compiler supply "AppName" here, and
            // each other setter likewise reports its own property name.
            OnPropertyChanged();
        }
    }

    public string AppThemeDark
    {
        get => appThemeDark;
        set
        {
            if (string.Equals(appThemeDark, value, StringComparison.Ordinal))
                return;
            appThemeDark = value;
            OnPropertyChanged();
        }
    }

    public string AppThemeDarkString
    {
        get => appThemeDarkString;
        set
        {
            if (string.Equals(appThemeDarkString, value, StringComparison.Ordinal))
                return;
            appThemeDarkString = value;
            OnPropertyChanged();
        }
    }

    public string AppThemeLight
    {
        get => appThemeLight;
        set
        {
            if (string.Equals(appThemeLight, value, StringComparison.Ordinal))
                return;
            appThemeLight = value;
            OnPropertyChanged();
        }
    }

    public string AppThemeLightString
    {
        get => appThemeLightString;
        set
        {
            if (string.Equals(appThemeLightString, value, StringComparison.Ordinal))
                return;
            appThemeLightString = value;
            OnPropertyChanged();
        }
    }

    /// <summary>
    /// Same compare, store, notify pattern as the properties above; a new string property should
    /// copy it so the early return stays ahead of the assignment.
    /// </summary>
    public string TitleBarForeground
    {
        get => titleBarForeground;
        set
        {
            if (string.Equals(titleBarForeground, value, StringComparison.Ordinal))
                return;
            titleBarForeground = value;
            OnPropertyChanged();
        }
    }

    public string TitleBarForegroundString
    {
        get => titleBarForegroundString;
        set
        {
            if (string.Equals(titleBarForegroundString, value, StringComparison.Ordinal))
                return;
            titleBarForegroundString = value;
            OnPropertyChanged();
        }
    }

    public string BackspaceButton
    {
        get => backspaceButton;
        set
        {
            if (string.Equals(backspaceButton, value, StringComparison.Ordinal))
                return;
            backspaceButton = value;
            OnPropertyChanged();
        }
    }

    public string BusinessName
    {
        get => businessName;
        set
        {
            if (string.Equals(businessName, value, StringComparison.Ordinal))
                return;
            businessName = value;
            OnPropertyChanged();
        }
    }

    public string CancelButton
    {
        get => cancelButton;
        set
        {
            if (string.Equals(cancelButton, value, StringComparison.Ordinal))
                return;
            cancelButton = value;
            OnPropertyChanged();
        }
    }

    public string ContinueButton
    {
        get => continueButton;
        set
        {
            if (string.Equals(continueButton, value, StringComparison.Ordinal))
                return;
            continueButton = value;
            OnPropertyChanged();
        }
    }

    /// <summary>
    /// Setting this to the string it already holds returns early, so repeated assignments of one
    /// value during loading raise at most one event.
    /// </summary>
    public string NewOrderBackground
    {
        get => newOrderBackground;
        set
        {
            if (string.Equals(newOrderBackground, value, StringComparison.Ordinal))
                return;
            newOrderBackground = value;
            OnPropertyChanged();
        }
    }

    public string NewOrderButtons
    {
        get => newOrderButtons;
        set
        {
            if (string.Equals(newOrderButtons, value, StringComparison.Ordinal))
                return;
            newOrderButtons = value;
            OnPropertyChanged();
        }
    }

    public string OrderEntryScreenFunctions
    {
        get => orderEntryScreenFunctions;
        set
        {
            if (string.Equals(orderEntryScreenFunctions, value, StringComparison.Ordinal))
                return;
            orderEntryScreenFunctions = value;
            OnPropertyChanged();
        }
    }

    public string OrderEntryScreenSettleButtons
    {
        get => orderEntryScreenSettleButtons;
        set
        {
            if (string.Equals(orderEntryScreenSettleButtons, value, StringComparison.Ordinal))
                return;
            orderEntryScreenSettleButtons = value;
            OnPropertyChanged();
        }
    }

    public string OrderEntryScreenSubmitButton
    {
        get => orderEntryScreenSubmitButton;
        set
        {
            if (string.Equals(orderEntryScreenSubmitButton, value, StringComparison.Ordinal))
                return;
            orderEntryScreenSubmitButton = value;
            OnPropertyChanged();
        }
    }

    public string TransactionBackground
    {
        get => transactionBackground;
        set
        {
            if (string.Equals(transactionBackground, value, StringComparison.Ordinal))
                return;
            transactionBackground = value;
            OnPropertyChanged();
        }
    }

    public string TransactionButtons
    {
        get => transactionButtons;
        set
        {
            if (string.Equals(transactionButtons, value, StringComparison.Ordinal))
                return;
            transactionButtons = value;
            OnPropertyChanged();
        }
    }

    public double ButtonCornerRadius
    {
        get => buttonCornerRadius;
        set
        {
            // Uses exact double equality, so 4.0 then 4.0 raises once; NaN never equals itself, so
            // assigning NaN again raises the event every time.
            if (buttonCornerRadius == value)
                return;
            buttonCornerRadius = value;
            OnPropertyChanged();
        }
    }

    public int MenuItemButtonFontSize
    {
        get => menuItemButtonFontSize;
        set
        {
            // Integer comparison, so assigning 14 twice in a row raises only one event.
            if (menuItemButtonFontSize == value)
                return;
            menuItemButtonFontSize = value;
            OnPropertyChanged();
        }
    }

    /// <summary>
    /// Stays null until something subscribes; OnPropertyChanged's null-conditional call makes
    /// raising with no subscribers a no-op.
    /// </summary>
    public event PropertyChangedEventHandler PropertyChanged;

    /// <summary>
    /// Virtual, so a subclass can override it to react to every change; an override that skips the
    /// base call stops all PropertyChanged events.
    /// </summary>
    protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null) => PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
}
