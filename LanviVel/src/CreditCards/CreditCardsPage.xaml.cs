/*
 * Builds the credit cards page from its markup and binds it to a view model resolved from the
 * default container.
 */
using System;
using NormeVia.ViewModels.CreditCards;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;

namespace LanviVel.Views.CreditCards;
public partial class CreditCardsPage
{
	public CreditCardsPage()
    {
        try
        {
            InitializeComponent();
            BindingContext = Ioc.Default.GetRequiredService<CreditCardsViewModel>();
        }
        catch (Exception ex)
        {
            // Errors are reported, not rethrown, so the page still constructs, possibly without
            // markup or binding context.
            Crashes.TrackError(ex);
        }
    }
}
