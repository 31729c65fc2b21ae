/*
 * Builds the page from its compiled XAML and binds it to the order-entry view model from the
 * default service container, reporting construction failures to App Center instead of throwing.
 */
using System;

using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
  [XamlCompilation(XamlCompilationOptions.Compile)]
  public partial class SplitMethodsPage_Phone : ContentPage
  {
    public SplitMethodsPage_Phone()
    {
      try
      {
        InitializeComponent();
        // GetRequiredService throws if the view model is unregistered, so that case is caught and
        // reported below.
        BindingContext = Ioc.Default.GetRequiredService<OrderEntryViewModel>();
      }
      catch (Exception e)
      {
        Crashes.TrackError(e);
      }
    }
  }
}
