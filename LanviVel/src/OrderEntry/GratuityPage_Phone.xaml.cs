/*
 * Builds the phone gratuity screen in code: the constructor runs InitializeComponent and then
 * replaces Content with a scroll view from CreateGratuityLayout. Every control is bound by
 * property path to the inherited BindingContext, and nothing here sets that context. The stack
 * holds three mode buttons, a settings grid for automatic gratuity, an amount grid with two preset
 * buttons, and a number-pad grid. Each button sends the same GuestCheckButtonCommand, and only the
 * preset buttons pass a parameter.
 */
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
  [XamlCompilation(XamlCompilationOptions.Compile)]
  public partial class GratuityPage_Phone : ContentPage
  {
    public GratuityPage_Phone()
    {
      InitializeComponent();
      // Assigned after InitializeComponent, so this replaces any content that call set.
      Content = CreateGratuityLayout();
    }

    private View CreateGratuityLayout()
    {
      this.SetBinding(TitleProperty, nameof(OrderEntryViewModel.TT_GRATUITY));
      // String paths, unlike the nameof paths, are not checked by the compiler, so renaming a
      // property on the bound object breaks this binding silently.
      this.SetBinding(BackgroundColorProperty, "AppTheme.AppThemeDark", BindingMode.TwoWay);

      var modeButtons = new Grid
      {
        ColumnDefinitions =
        {
          new ColumnDefinition { Width = GridLength.Star },
          new ColumnDefinition { Width = GridLength.Star },
          new ColumnDefinition { Width = GridLength.Star }
        }
      };
      // Children.Add(view, column, row) places each button in its own star column of row 0; these
      // three pass no CommandParameter, so the command cannot tell them apart by parameter.
      modeButtons.Children.Add(CreateCommandButton(nameof(OrderEntryViewModel.TT_AUTOMATICGRATUITY)), 0, 0);
      modeButtons.Children.Add(CreateCommandButton(nameof(OrderEntryViewModel.TT_PERCENTAGE)), 1, 0);
      modeButtons.Children.Add(CreateCommandButton(nameof(OrderEntryViewModel.TT_FIXEDAMOUNT)), 2, 0);

      grdAutomaticGratuity = new Grid
      {
        ColumnDefinitions =
        {
          new ColumnDefinition { Width = GridLength.Star },
          new ColumnDefinition { Width = GridLength.Star }
        }
      };
      // This binding shows or hides the whole settings block, title and rows together.
      grdAutomaticGratuity.SetBinding(IsVisibleProperty, nameof(OrderEntryViewModel.AutomaticGratuityVisible), BindingMode.TwoWay);

      var settingsTitle = new Label { FontAttributes = FontAttributes.Bold };
      settingsTitle.SetBinding(Label.TextProperty, nameof(OrderEntryViewModel.TT_AUTOMATICGRATUITYSETTINGS));
      // The overload here takes left, right, top and bottom, so the title spans columns 0 to 1 of
      // row 0, which is why the setting rows start at row 1.
      grdAutomaticGratuity.Children.Add(settingsTitle, 0, 2, 0, 1);

      // Rows 1 to 5 are never declared; the grid adds row definitions as children are placed in
      // them.
      AddSettingRow(grdAutomaticGratuity, 1, nameof(OrderEntryViewModel.TT_ORDERTYPE), "CurrentOrderInfo.OrderType.OrderType1");
      AddSettingRow(grdAutomaticGratuity, 2, nameof(OrderEntryViewModel.TT_MINIMUMGUESTS), "CurrentOrderInfo.OrderType.GratuityMinimumGuestText");
      AddSettingRow(grdAutomaticGratuity, 3, nameof(OrderEntryViewModel.TT_GRATUITY), "CurrentOrderInfo.OrderType.GratuityAmountPercentText");
      AddSettingRow(grdAutomaticGratuity, 4, nameof(OrderEntryViewModel.TT_INCLUDETAX), "CurrentOrderInfo.OrderType.IncludeTaxInGratuityCalculationText");
      AddSettingRow(grdAutomaticGratuity, 5, nameof(OrderEntryViewModel.TT_EXCLUDEDISCOUNTS), "CurrentOrderInfo.OrderType.ExcludeDiscountFromMandatoryGratuityText");

      grdGratuityPercent = new Grid
      {
        ColumnDefinitions =
        {
          new ColumnDefinition { Width = GridLength.Star },
          new ColumnDefinition { Width = GridLength.Star }
        }
      };

      var amountCaption = new Label();
      amountCaption.SetBinding(Label.TextProperty, nameof(OrderEntryViewModel.TT_AMOUNT));
      grdGratuityPercent.Children.Add(amountCaption, 0, 0);

      var amountValue = new Label { HorizontalTextAlignment = TextAlignment.End };
      // N2 formats the amount with two decimals, so 12.5 shows as "12.50", using the current
      // culture's separators.
      amountValue.SetBinding(Label.TextProperty, "CurrentOrderInfo.GratuityAmount", stringFormat: "{0:N2}");
      grdGratuityPercent.Children.Add(amountValue, 1, 0);

      var fixedAmountButtons = new Grid
      {
        ColumnDefinitions =
        {
          new ColumnDefinition { Width = GridLength.Star },
          new ColumnDefinition { Width = GridLength.Star }
        }
      };
      fixedAmountButtons.SetBinding(IsVisibleProperty, nameof(OrderEntryViewModel.GratuityButtonsVisible), BindingMode.TwoWay);
      fixedAmountButtons.Children.Add(CreateFixedAmountButton(nameof(OrderEntryViewModel.FixedGratuityAmount1)), 0, 0);
      fixedAmountButtons.Children.Add(CreateFixedAmountButton(nameof(OrderEntryViewModel.FixedGratuityAmount2)), 1, 0);
      // Spans both columns in row 1, so the two preset buttons sit below the amount line.
      grdGratuityPercent.Children.Add(fixedAmountButtons, 0, 2, 1, 2);

      grdGratuityNumberPad = new Grid();
      var numberPadButton = new Button();
      numberPadButton.SetBinding(Button.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
      // This button has no text binding, so it shows no text unless something else sets it.
      grdGratuityNumberPad.Children.Add(numberPadButton, 0, 0);

      return new ScrollView
      {
        Content = new StackLayout
        {
          Children =
          {
            modeButtons,
            grdAutomaticGratuity,
            grdGratuityPercent,
            grdGratuityNumberPad
          }
        }
      };
    }

    /// <summary>
    /// Binds only Command and Text, so the command receives no parameter from these buttons.
    /// </summary>
    private static Button CreateCommandButton(string textPath)
    {
      var button = new Button();
      button.SetBinding(Button.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
      button.SetBinding(Button.TextProperty, textPath);
      return button;
    }

    private static Button CreateFixedAmountButton(string amountPath)
    {
      var button = new Button();
      button.SetBinding(Button.CommandProperty, nameof(OrderEntryViewModel.GuestCheckButtonCommand));
      button.SetBinding(Button.TextProperty, amountPath);
      // Text and parameter use the same path, so the command receives the same preset value that
      // the button shows.
      button.SetBinding(Button.CommandParameterProperty, amountPath);
      return button;
    }

    /// <summary>
    /// Writes a caption in column 0 and an end-aligned value in column 1 of the given row; the
    /// caller must pass distinct rows or labels overlap.
    /// </summary>
    private static void AddSettingRow(Grid grid, int row, string captionPath, string valuePath)
    {
      var caption = new Label();
      caption.SetBinding(Label.TextProperty, captionPath);
      grid.Children.Add(caption, 0, row);

      var value = new Label { HorizontalTextAlignment = TextAlignment.End };
      value.SetBinding(Label.TextProperty, valuePath, BindingMode.TwoWay);
      grid.Children.Add(value, 1, row);
    }
  }
}
