using System;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using NormeVia.ViewModels.CustomerInfo;

namespace LanviVel.Views
{
    public partial class CustomerInfoPage
    {
        /// <summary>
        /// The recent calls panel lists the caller ID log each time the page shows.
        /// </summary>
        protected override async void OnAppearing()
        {
            try
            {
                base.OnAppearing();
                await Ioc.Default.GetRequiredService<CustomerInfoViewModel>().FillCallerIdList();
            }
            catch (Exception exception)
            {
                Crashes.TrackError(exception);
            }
        }
    }
}
