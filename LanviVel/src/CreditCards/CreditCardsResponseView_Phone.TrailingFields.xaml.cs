/*
 * Builds five labels for the phone response view: the text and value of response fields 9 and 10,
 * then a blank one, each colored by the view model's results color.
 */
using NormeVia.ViewModels.CreditCards;
using Xamarin.Forms;

namespace LanviVel.Views.CreditCards
{
    public partial class CreditCardsResponseView_Phone : ContentView
    {
        private View[] CreateResponseFieldLabels()
        {
            // The order is text then value for field 9, then field 10, and the null entry comes
            // last.
            return new View[]
            {
                CreateResponseFieldLabel(nameof(CreditCardsViewModel.ResponseFieldText9)),
                CreateResponseFieldLabel(nameof(CreditCardsViewModel.ResponseFieldValue9)),
                CreateResponseFieldLabel(nameof(CreditCardsViewModel.ResponseFieldText10)),
                CreateResponseFieldLabel(nameof(CreditCardsViewModel.ResponseFieldValue10)),
                CreateResponseFieldLabel(null)
            };
        }

        private static Label CreateResponseFieldLabel(string textPath)
        {
            var label = new Label();
            label.SetBinding(Label.TextColorProperty, nameof(CreditCardsViewModel.ResultsForegroundColor));
            // With a null path, only the color is bound, so the label's text stays empty.
            if (textPath != null)
            {
                label.SetBinding(Label.TextProperty, textPath);
            }
            return label;
        }
    }
}
