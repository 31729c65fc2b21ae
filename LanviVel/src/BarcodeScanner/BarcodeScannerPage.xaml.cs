/*
 * Shows a ZXing camera scanner and hands the text of each decoded barcode to the scanner view
 * model. Scanning is switched on when the page appears and off when it disappears. Every step
 * catches its own exceptions and reports them to App Center instead of rethrowing.
 */
using System;
using NormeVia.ViewModels.BarcodeScannerPage;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using ZXing;

namespace LanviVel.Views.BarcodeScanner
{
		[XamlCompilation(XamlCompilationOptions.Compile)]
		public partial class BarcodeScannerPage : ContentPage
		{
				public BarcodeScannerPage ()
				{
						try
						{
								InitializeComponent();
								BindingContext = Ioc.Default.GetRequiredService<NormeVia.ViewModels.BarcodeScannerPage.BarcodeScannerPageViewModel>();
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				protected override void OnAppearing()
				{
						try
						{
								base.OnAppearing();
								zxing.IsScanning = true;
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				protected override void OnDisappearing()
				{
						try
						{
								base.OnDisappearing();
								zxing.IsScanning = false;
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}

				private void zxing_OnScanResult(Result result)
				{
						try
						{
								// This resolves the view model from the container again on each
								// scan rather than reading BindingContext. Whether it is the same
								// instance the page is bound to depends on how the view model is
								// registered.
								Ioc.Default.GetRequiredService<NormeVia.ViewModels.BarcodeScannerPage.BarcodeScannerPageViewModel>().ProcessBarcode(result.Text);
						}
						catch (Exception err)
						{
								Crashes.TrackError(err);
						}
				}
		}
}
