using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Syncfusion.XForms.Buttons;
using System;
using Xamarin.Essentials;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class BarMenuModifierPage : ContentPage
	{
		public BarMenuModifierPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Command does not await this async lambda, so the tap returns before AddBarModifier
		/// finishes and the view model is looked up on every tap.
		/// </summary>
		Command BarModifiersCommand { get; } = new Command<BarOptional>(async (BarOptional BarOptionalDetail) =>
		{
			var vm = MobileHelper.GetViewModel<OrderEntryViewModel>();
			await vm.AddBarModifier(BarOptionalDetail.BarOptionalId);
		});
	}
}
