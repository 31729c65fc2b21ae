/*
 * Builds the phone response panel in code: an outer frame holding the result field labels, a
 * balance-due frame and a column of buttons. Colours, text and visibility are bound by path to the
 * inherited BindingContext, so the panel follows the view model as results change.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Syncfusion.XForms.Buttons;
using NormeVia.ViewModels.CreditCards;

namespace LanviVel.Views.CreditCards
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CreditCardsResponseView_Phone : ContentView
    {
        /// <summary>
        /// Layout and bindings live in the paired XAML, compiled ahead of time.
        /// </summary>
        public CreditCardsResponseView_Phone()
        {
            // Must run first; named XAML elements are null until it completes.
            InitializeComponent();
        }

		/// <summary>
		/// Set only inside InitializeComponent, so these fields stay null until the constructor has
		/// run it.
		/// </summary>
		private Frame bdResponse;
		private Frame bdResponseBalanceDue;
		private SfButton btnReversal;


		/// <summary>
		/// Every binding here is by path only and resolves against whatever BindingContext the host
		/// assigns.
		/// </summary>
		private void InitializeComponent()
		{
			bdResponse = new Frame { Padding = 10, HasShadow = false };
			bdResponse.SetBinding(BackgroundColorProperty, nameof(CreditCardsViewModel.ResultsBackgroundColor));
			bdResponse.SetBinding(Frame.BorderColorProperty, nameof(CreditCardsViewModel.ResultsForegroundColor));

			var responseLayout = new StackLayout { Spacing = 10 };
			responseLayout.SetBinding(BackgroundColorProperty, nameof(CreditCardsViewModel.ResultsBackgroundColor));

			bdResponseBalanceDue = new Frame { Padding = 10, HasShadow = false };
			bdResponseBalanceDue.SetBinding(BackgroundColorProperty, nameof(CreditCardsViewModel.ResponseBalanceDueBackground));
			bdResponseBalanceDue.SetBinding(IsVisibleProperty, nameof(CreditCardsViewModel.ResponseBalanceDueVisible));
			var lblBalanceDue = new Label
			{
				FontSize = 20,
				FontAttributes = FontAttributes.Bold,
				HorizontalTextAlignment = TextAlignment.Center,
				VerticalTextAlignment = TextAlignment.Center
			};
			lblBalanceDue.SetBinding(Label.TextProperty, nameof(CreditCardsViewModel.ResponseBalanceDueText));
			bdResponseBalanceDue.Content = lblBalanceDue;

			var buttonsLayout = new StackLayout { Spacing = 10 };
			buttonsLayout.SetBinding(IsVisibleProperty, nameof(CreditCardsViewModel.ResponseButtonsVisible));

			var btnReceipt = CreateColoredResponseButton("TT_RECEIPT", "200");
			var btnSignatureSlip = CreateColoredResponseButton("TT_SIGNATURESLIP", "201");
			var btnAddGratuity = CreateColoredResponseButton(nameof(CreditCardsViewModel.AddGratuityButtonText), "202");
			btnAddGratuity.SetBinding(IsEnabledProperty, nameof(CreditCardsViewModel.AddGratuityResponseButtonEnabled));

			var lblResponseIcon = new Label
			{
				FontSize = 20,
				HorizontalTextAlignment = TextAlignment.Center,
				VerticalTextAlignment = TextAlignment.Center
			};
			lblResponseIcon.SetBinding(Label.TextColorProperty, nameof(CreditCardsViewModel.ResultsForegroundColor));
			lblResponseIcon.SetBinding(Label.TextProperty, nameof(CreditCardsViewModel.ResponseIconData));

			var btnOverrideDuplicate = new SfButton();
			btnOverrideDuplicate.SetBinding(SfButton.CommandProperty, nameof(CreditCardsViewModel.MainButtonCommand));
			btnOverrideDuplicate.SetBinding(IsVisibleProperty, nameof(CreditCardsViewModel.OverrideDuplicateVisible));
			btnOverrideDuplicate.SetBinding(SfButton.TextProperty, "TT_OVERRIDEDUPLICATETRANSACTION");

			btnReversal = new SfButton();
			btnReversal.SetBinding(SfButton.CommandProperty, nameof(CreditCardsViewModel.MainButtonCommand));
			btnReversal.SetBinding(IsVisibleProperty, nameof(CreditCardsViewModel.ReversalFromResponseButtonVisible));
			btnReversal.SetBinding(SfButton.TextProperty, nameof(CreditCardsViewModel.ResponseFieldText1));

			buttonsLayout.Children.Add(btnReceipt);
			buttonsLayout.Children.Add(btnSignatureSlip);
			buttonsLayout.Children.Add(btnAddGratuity);
			buttonsLayout.Children.Add(lblResponseIcon);
			buttonsLayout.Children.Add(btnOverrideDuplicate);
			buttonsLayout.Children.Add(btnReversal);

			foreach (var label in CreateResponseFieldLabels())
				responseLayout.Children.Add(label);
			responseLayout.Children.Add(bdResponseBalanceDue);
			responseLayout.Children.Add(buttonsLayout);
			bdResponse.Content = responseLayout;

			Content = bdResponse;
		}

		/// <summary>
		/// Builds a button drawn in the current result colours (background, text and border), so it
		/// matches the outcome panel; every such button runs the shared MainButtonCommand with its id.
		/// </summary>
		private static SfButton CreateColoredResponseButton(string textPath, string buttonId)
		{
			// CommandParameter is a fixed id string; for example, the signature slip button sends
			// "201" to the shared MainButtonCommand.
			var button = new SfButton { BorderWidth = 1, CommandParameter = buttonId };
			button.SetBinding(BackgroundColorProperty, nameof(CreditCardsViewModel.ResultsBackgroundColor));
			button.SetBinding(SfButton.CommandProperty, nameof(CreditCardsViewModel.MainButtonCommand));
			button.SetBinding(SfButton.TextColorProperty, nameof(CreditCardsViewModel.ResultsForegroundColor));
			button.SetBinding(SfButton.TextProperty, textPath);
			// Border and text both bind to ResultsForegroundColor, so they change colour together.
			button.SetBinding(SfButton.BorderColorProperty, nameof(CreditCardsViewModel.ResultsForegroundColor));
			return button;
		}
    
    }
}
