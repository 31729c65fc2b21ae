using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry {
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class ButtonsView : ContentView {
        /// <summary>
        /// Constructor never throws.
        /// </summary>
        public ButtonsView() {
            try {
                // If loading throws, the error is reported and the view stays constructed,
                // possibly without its layout.
                InitializeComponent();
            } catch (Exception e) {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(e);
            }
        }

        void ScrollToTop() {
        }
    }
}
