using System;

using NormeVia.ViewModels.OrderEntry;

using Microsoft.AppCenter.Crashes;

using Syncfusion.SfNumericUpDown.XForms;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry.GuestCheck;

/// <summary>
/// Provides a graphical to the Order Entry screen for selecting the number of guests and completing the guest check.
/// </summary>
[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class GuestSelectView : ContentView
{
    /// <summary>
    /// Provides a graphical to the Order Entry screen for selecting the number of guests and completing the guest check.
    /// </summary>
    public GuestSelectView()
    {
        InitializeComponent();
    }

    /// <summary>
    /// Regenerates the total guest count as a string to be placed into <see cref="OrderEntryViewModel.CurrentGuestText"/>.
    /// </summary>
    private void GuestsUpdown_ValueChanged(object sender, ValueEventArgs e)
    {
        try
        {
            // A null or wrong-typed BindingContext makes this call throw, which is caught below so
            // a stepper change never crashes the page.
            vm().SetCurrentGuestsText();
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
        }
    }

    /// <summary>
    /// Gets the BindingContext as a <see cref="OrderEntryViewModel"/>.
    /// </summary>
    private OrderEntryViewModel vm()
    {
        try
        {
            // A direct cast throws on a BindingContext of another type.
            return (OrderEntryViewModel)BindingContext;
        }
        catch (Exception ex)
        {
            Crashes.TrackError(ex);
            // Swallows a failed cast and yields null, so callers must tolerate a null view model;
            // the error is only reported, never rethrown.
            return null!;
        }
    }
}
