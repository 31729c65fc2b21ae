/*
 * Builds the guest check view entirely in code: a six-row grid holds order info, guest selection,
 * the stretching item list, totals, and separate tablet and phone button bars chosen by binding,
 * all inside a bordered frame. Buttons pass string parameters or resource dialogs to view model
 * commands.
 */
using System;
using LanviVel.ViewModels;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.CommunityToolkit.UI.Views;
using Xamarin.CommunityToolkit.Effects;
using Xamarin.CommunityToolkit.UI.Views;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using NormeVia.ViewModels.OrderEntry;
using Syncfusion.XForms.Buttons;
using Syncfusion.XForms.PopupLayout;

namespace LanviVel.Views.OrderEntry.GuestCheck
{
    public partial class GuestCheckView : ContentView
    {
        /// <summary>
        /// Font file and family name for the regular-weight icon glyphs on the receipt, cancel and
        /// submit buttons.
        /// </summary>
        private const string RegularIconFont = "fa-regular-400.ttf#Font Awesome 5 Pro Regular";

        /// <summary>
        /// Set to this in InitializeComponent, the same object registered under "guestCheckView" in
        /// the name scope.
        /// </summary>
        private GuestCheckView guestCheckView;

        /// <summary>
        /// Builds the view in code; dialogs go into Resources before the buttons, since submit and
        /// cancel buttons fetch them by key as their command parameter.
        /// </summary>
        private void InitializeComponent()
        {
            Xamarin.Forms.Internals.INameScope nameScope = Xamarin.Forms.Internals.NameScope.GetNameScope(this) ?? new Xamarin.Forms.Internals.NameScope();
            Xamarin.Forms.Internals.NameScope.SetNameScope(this, nameScope);
            nameScope.RegisterName("guestCheckView", this);
            if (StyleId == null)
                StyleId = "guestCheckView";
            guestCheckView = this;

            var resources = new ResourceDictionary();
            Resources = resources;

            // Submit confirmation dialog
            var submitConfirmationView = new PopupView
            {
                AppearanceMode = AppearanceMode.TwoButton,
                HeaderHeight = 70,
                HeightRequest = 200,
                ShowCloseButton = false
            };
            submitConfirmationView.SetBinding(PopupView.AcceptCommandProperty, "SubmitConfirmationOKCommand");
            submitConfirmationView.SetBinding(PopupView.DeclineButtonTextProperty, "TT_CANCEL");
            submitConfirmationView.SetBinding(PopupView.AcceptButtonTextProperty, new MultiBinding
            {
                Converter = (IMultiValueConverter)GetStaticResource("CombineStringsConverter"),
                Bindings =
                {
                    new Binding(".", source: "  "),
                    new Binding("TT_CONTINUE"),
                    new Binding(".", source: "  ")
                }
            });
            submitConfirmationView.PopupStyle = new PopupStyle
            {
                AcceptButtonBackgroundColor = Color.ForestGreen,
                AcceptButtonTextColor = Color.White,
                BlurIntensity = BlurIntensity.Dark,
                DeclineButtonBackgroundColor = Color.Gray,
                DeclineButtonTextColor = Color.White,
                HeaderTextColor = Color.White
            };
            submitConfirmationView.HeaderTemplate = new DataTemplate(CreateSubmitConfirmationHeader);
            submitConfirmationView.ContentTemplate = new DataTemplate(CreateSubmitConfirmationContent);

            var submitConfirmationDialog = new SfPopupLayout
            {
                OverlayMode = OverlayMode.Blur,
                PopupView = submitConfirmationView
            };
            resources.Add("SubmitConfirmationDialog", submitConfirmationDialog);

            // Cancel order dialog
            var cancelOrderView = new PopupView
            {
                Margin = new Thickness(20, 0),
                AppearanceMode = AppearanceMode.TwoButton,
                HeightRequest = 250
            };
            cancelOrderView.SetBinding(PopupView.AcceptButtonTextProperty, "TT_CANCELORDER");
            cancelOrderView.SetBinding(PopupView.AcceptCommandProperty, "XamarinCancelConfirmationCommand");
            cancelOrderView.SetBinding(PopupView.DeclineButtonTextProperty, "TT_RETURNTOORDER");
            cancelOrderView.PopupStyle = new PopupStyle
            {
                AcceptButtonBackgroundColor = Color.Firebrick,
                AcceptButtonTextColor = Color.White,
                BlurIntensity = BlurIntensity.Dark,
                DeclineButtonBackgroundColor = Color.Gray,
                DeclineButtonTextColor = Color.White,
                HeaderFontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HeaderTextColor = Color.White
            };
            cancelOrderView.HeaderTemplate = new DataTemplate(CreateCancelOrderHeader);
            cancelOrderView.ContentTemplate = new DataTemplate(CreateCancelOrderContent);

            var cancelOrderDialog = new SfPopupLayout
            {
                OverlayMode = OverlayMode.Blur,
                PopupView = cancelOrderView
            };
            resources.Add("CancelOrderDialog", cancelOrderDialog);
            Resources = resources;

            // Main layout
            var mainGrid = new Grid
            {
                RowDefinitions =
                {
                    new RowDefinition { Height = GridLength.Auto },
                    new RowDefinition { Height = GridLength.Auto },
                    new RowDefinition { Height = GridLength.Star },
                    new RowDefinition { Height = GridLength.Auto },
                    new RowDefinition { Height = GridLength.Auto },
                    new RowDefinition { Height = GridLength.Auto }
                }
            };

            mainGrid.Children.Add(new OrderInfoView());

            var guestSelectLayout = new StackLayout { IsVisible = true };
            Grid.SetRow(guestSelectLayout, 1);
            guestSelectLayout.Children.Add(new GuestSelectView { VerticalOptions = LayoutOptions.Start });
            mainGrid.Children.Add(guestSelectLayout);

            var orderItems = new OrderItemsView { VerticalOptions = LayoutOptions.FillAndExpand };
            Grid.SetRow(orderItems, 2);
            mainGrid.Children.Add(orderItems);

            var orderTotals = new OrderTotalsView();
            Grid.SetRow(orderTotals, 3);
            mainGrid.Children.Add(orderTotals);

            // Tablet button bar
            var tabletButtons = new Grid { HeightRequest = 55 };
            Grid.SetRow(tabletButtons, 4);
            tabletButtons.SetBinding(IsVisibleProperty, new Binding(".", converter: (IValueConverter)GetStaticResource("IsPhoneConverterNOT")));

            var settleColumn = new ColumnDefinition();
            settleColumn.SetBinding(ColumnDefinition.WidthProperty, new Binding("TabletSettleButtonVisible", converter: (IValueConverter)GetStaticResource("BoolToGridLengthStarConverter")));
            var creditColumn = new ColumnDefinition();
            creditColumn.SetBinding(ColumnDefinition.WidthProperty, new Binding("XamarinSettleCreditButtonVisible", converter: (IValueConverter)GetStaticResource("BoolToGridLengthStarConverter")));
            tabletButtons.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(75) });
            tabletButtons.ColumnDefinitions.Add(settleColumn);
            tabletButtons.ColumnDefinitions.Add(creditColumn);
            tabletButtons.ColumnDefinitions.Add(new ColumnDefinition());

            var tabletReceiptButton = new SfButton
            {
                Padding = new Thickness(0),
                CommandParameter = "RECEIPT",
                CornerRadius = new Thickness(8)
            };
            tabletReceiptButton.SetBinding(SfButton.BackgroundColorProperty, new Binding("PrintReceiptButtonValue", converter: (IValueConverter)GetStaticResource("ReceiptButtonBackgroundColor")));
            tabletReceiptButton.SetBinding(SfButton.CommandProperty, new Binding("GuestCheckButtonCommand", BindingMode.OneTime));

            var receiptContent = new Grid
            {
                RowDefinitions =
                {
                    new RowDefinition(),
                    new RowDefinition { Height = GridLength.Auto },
                    new RowDefinition { Height = GridLength.Auto }
                }
            };
            receiptContent.Children.Add(new Label
            {
                Margin = new Thickness(0, 3, 0, 0),
                FontFamily = RegularIconFont,
                FontSize = 23,
                HorizontalTextAlignment = TextAlignment.Center,
                Text = "\uF543",
                TextColor = Color.White,
                VerticalOptions = LayoutOptions.Center,
                VerticalTextAlignment = TextAlignment.Center
            });
            var receiptText = new Label
            {
                Margin = new Thickness(0, 0, 0, 3),
                FontAttributes = FontAttributes.Bold,
                FontSize = Device.GetNamedSize(NamedSize.Micro, typeof(Label)),
                HorizontalTextAlignment = TextAlignment.Center,
                TextColor = Color.White,
                VerticalTextAlignment = TextAlignment.Center
            };
            Grid.SetRow(receiptText, 1);
            receiptText.SetBinding(Label.TextProperty, "PrintReceiptButtonText");
            receiptContent.Children.Add(receiptText);
            tabletReceiptButton.Content = receiptContent;
            tabletButtons.Children.Add(tabletReceiptButton);

            var tabletSettleButton = new SfButton
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.DarkSlateGray,
                CommandParameter = "SETTLEORDERTABLET",
                CornerRadius = new Thickness(8),
                FontAttributes = FontAttributes.Bold
            };
            Grid.SetColumn(tabletSettleButton, 1);
            tabletSettleButton.SetBinding(SfButton.CommandProperty, new Binding("SubmitButtonCommand", BindingMode.OneTime));
            tabletSettleButton.SetBinding(SfButton.TextProperty, "TT_SETTLE");
            tabletSettleButton.SetBinding(IsVisibleProperty, new MultiBinding
            {
                Converter = (IMultiValueConverter)GetStaticResource("BooleanMultiConverter"),
                Bindings =
                {
                    new Binding("TabletSettleButtonVisible"),
                    new Binding("CurrentUser.CurrentPermission.AllowSettle")
                }
            });
            tabletButtons.Children.Add(tabletSettleButton);

            var tabletCreditButton = new SfButton
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.DarkSlateBlue,
                CommandParameter = "CREDIT",
                CornerRadius = new Thickness(8),
                FontAttributes = FontAttributes.Bold
            };
            Grid.SetColumn(tabletCreditButton, 2);
            tabletCreditButton.SetBinding(SfButton.CommandProperty, new Binding("SubmitButtonCommand", BindingMode.OneTime));
            tabletCreditButton.SetBinding(IsVisibleProperty, "XamarinSettleCreditButtonVisible");
            tabletCreditButton.SetBinding(SfButton.TextProperty, "TT_CREDIT");
            tabletButtons.Children.Add(tabletCreditButton);

            var tabletSubmitButton = new SfButton
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.DarkGreen,
                CommandParameter = GetStaticResource("SubmitConfirmationDialog"),
                CornerRadius = new Thickness(8),
                FontAttributes = FontAttributes.Bold
            };
            Grid.SetColumn(tabletSubmitButton, 3);
            tabletSubmitButton.SetBinding(SfButton.CommandProperty, new Binding("SubmitConfirmationCommand", BindingMode.OneTime));
            tabletSubmitButton.SetBinding(SfButton.TextProperty, "TT_SUBMIT");
            tabletButtons.Children.Add(tabletSubmitButton);

            mainGrid.Children.Add(tabletButtons);

            // Phone button bar
            var phoneButtons = new Grid
            {
                HeightRequest = 55,
                ColumnDefinitions =
                {
                    new ColumnDefinition(),
                    new ColumnDefinition { Width = GridLength.Auto },
                    new ColumnDefinition { Width = GridLength.Auto },
                    new ColumnDefinition { Width = GridLength.Auto },
                    new ColumnDefinition { Width = GridLength.Auto },
                    new ColumnDefinition()
                }
            };
            Grid.SetRow(phoneButtons, 5);
            phoneButtons.SetBinding(IsVisibleProperty, "XamarinIsPhone");

            var phoneCancelButton = new SfButton
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.Crimson,
                CommandParameter = GetStaticResource("CancelOrderDialog"),
                CornerRadius = new Thickness(8),
                FontFamily = RegularIconFont,
                FontSize = 22,
                Text = "\uF104"
            };
            Grid.SetColumn(phoneCancelButton, 0);
            phoneCancelButton.SetBinding(SfButton.CommandProperty, new Binding("XamarinCancelCommand", BindingMode.OneTime));
            phoneButtons.Children.Add(phoneCancelButton);

            var phoneAllButtonsButton = new SfButton
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.DimGray,
                CommandParameter = "ALLBUTTONS",
                CornerRadius = new Thickness(8),
                FontFamily = (string)GetStaticResource("FontAwesomeSolid"),
                FontSize = 22,
                Text = "\uF58E",
                WidthRequest = 50
            };
            Grid.SetColumn(phoneAllButtonsButton, 1);
            phoneAllButtonsButton.SetBinding(SfButton.CommandProperty, new Binding("GuestCheckButtonCommand", BindingMode.OneTime));
            phoneButtons.Children.Add(phoneAllButtonsButton);

            var phoneMenuButton = new SfButton
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.DarkSlateBlue,
                CommandParameter = "XAMARINMENUCATEGORIES",
                CornerRadius = new Thickness(8),
                FontFamily = (string)GetStaticResource("FontAwesomeSolid"),
                FontSize = 22,
                Text = "\uF2E7",
                WidthRequest = 80
            };
            Grid.SetColumn(phoneMenuButton, 2);
            phoneMenuButton.SetBinding(SfButton.CommandProperty, new Binding("GuestCheckButtonCommand", BindingMode.OneTime));
            phoneButtons.Children.Add(phoneMenuButton);

            var phoneReceiptButton = new SfButton
            {
                Padding = new Thickness(0),
                CommandParameter = "RECEIPT",
                CornerRadius = new Thickness(8),
                FontFamily = RegularIconFont,
                FontSize = 22,
                Text = "\uF543",
                VerticalTextAlignment = TextAlignment.Center,
                WidthRequest = 50
            };
            Grid.SetColumn(phoneReceiptButton, 3);
            phoneReceiptButton.SetBinding(SfButton.BackgroundColorProperty, new Binding("PrintReceiptButtonValue", converter: (IValueConverter)GetStaticResource("ReceiptButtonBackgroundColor")));
            phoneReceiptButton.SetBinding(SfButton.CommandProperty, new Binding("GuestCheckButtonCommand", BindingMode.OneTime));
            phoneReceiptButton.SetBinding(SfButton.TextColorProperty, new Binding("PrintReceiptButtonValue", converter: (IValueConverter)GetStaticResource("ReceiptButtonForegroundColor")));
            phoneButtons.Children.Add(phoneReceiptButton);

            var phoneSettleButton = new SfButton
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.DarkSlateGray,
                CommandParameter = "SETTLEORDERTABLET",
                CornerRadius = new Thickness(8),
                FontAttributes = FontAttributes.Bold,
                FontFamily = (string)GetStaticResource("FontAwesomeSolid"),
                FontSize = 22,
                Text = "\uF788",
                WidthRequest = 50
            };
            Grid.SetColumn(phoneSettleButton, 4);
            phoneSettleButton.SetBinding(SfButton.CommandProperty, new Binding("SubmitButtonCommand", BindingMode.OneTime));
            phoneSettleButton.SetBinding(IsVisibleProperty, new MultiBinding
            {
                Converter = (IMultiValueConverter)GetStaticResource("BooleanMultiConverter"),
                Bindings =
                {
                    new Binding("TabletSettleButtonVisible"),
                    new Binding("CurrentUser.CurrentPermission.AllowSettle")
                }
            });
            phoneButtons.Children.Add(phoneSettleButton);

            var phoneSubmitButton = new SfButton
            {
                Margin = new Thickness(0),
                BackgroundColor = Color.DarkGreen,
                CommandParameter = GetStaticResource("SubmitConfirmationDialog"),
                CornerRadius = new Thickness(8),
                FontAttributes = FontAttributes.Bold,
                FontFamily = RegularIconFont,
                FontSize = 22,
                Text = "\uF105"
            };
            Grid.SetColumn(phoneSubmitButton, 5);
            phoneSubmitButton.SetBinding(SfButton.CommandProperty, new Binding("SubmitConfirmationCommand", BindingMode.OneTime));
            phoneButtons.Children.Add(phoneSubmitButton);

            mainGrid.Children.Add(phoneButtons);

            var frame = new Frame
            {
                Margin = new Thickness(5),
                Padding = new Thickness(5),
                BackgroundColor = Color.White,
                BorderColor = Color.LightGray,
                CornerRadius = 10,
                HasShadow = false,
                Content = mainGrid
            };
            Content = frame;
        }

        /// <summary>
        /// Looks in this view's resources first, then the application's; a key found in neither
        /// makes the indexer throw.
        /// </summary>
        private object GetStaticResource(string key)
        {
            // The null check covers a lookup made before Resources is assigned.
            if (Resources != null && Resources.TryGetValue(key, out object value))
                return value;
            return Application.Current.Resources[key];
        }
    }
}
