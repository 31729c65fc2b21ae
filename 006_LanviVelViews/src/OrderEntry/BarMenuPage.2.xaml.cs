using LanviVel.Services;
using NormeVia.ViewModels.OrderEntry;
using CommunityToolkit.Mvvm.Messaging;
using System.Collections.Concurrent;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;


namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class BarMenuPage : ContentPage
    {
        /// <summary>
        /// Takes no arguments, so the page carries no state of its own until its body has run.
        /// </summary>
        public BarMenuPage()
        {
            __InitComponentRuntime();
        }
    }
}
