/*
 * Code-behind for a seating chart page that gets its view model from the dependency injection
 * container and builds table visuals from the view model's seating chart details. When called from
 * order entry, SetPermissionAndLoadRoom switches the view model to table changing and loads the
 * tables of the selected room. Each table is drawn as a grid of stencil paths with an optional
 * caption, wrapped in a transparent button that sends the seat id to TableSelectedCommand.
 * Exceptions are reported to App Center Crashes and returned as false instead of being thrown.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using LormeTia;
using LanviVel.SeatingChart;
using NormeVia;
using NormeVia.ViewModels.Base;
using Microsoft.AppCenter.Crashes;
using Syncfusion.XForms.Buttons;
using Xamarin.Forms;
using Xamarin.Forms.Shapes;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class SeatingChartView : ContentPage
{
    public SeatingChartView()
    {
        try
        {
            InitializeComponent();
            // The status key control only exists after InitializeComponent, so its template has to
            // be assigned after that call.
            cvTableStatusKey.ItemTemplate = CreateTableStatusTemplate();
            // vm() casts BindingContext to this type, so this assignment must stay in sync with
            // that cast.
            BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default
                .GetRequiredService<SeatingChartXamarinViewModel>();
        }
        catch (Exception e)
        {
            // A failure here is only reported, so the page can still be created without a binding
            // context.
            Crashes.TrackError(e);
        }
    }


    private bool LoadSeatingChartMain(int seatingChartId = 1)
    {
        try
        {
            return true;
        }
        catch (Exception e)
        {
            Crashes.TrackError(e);
            return false;
        }
    }

    async Task<bool> LoadRoomTables(int seatingChartId = 1)
    {
        try
        {
            var roomLayout = new AbsoluteLayout();
            // Works on a snapshot of the details, keeps only entries not flagged image-only, and
            // takes at most five.
            var seats = vm().ActiveSeatingChartDetails.ToList()
                .Where(x => x.ImageOnly == false)
                .Take(5);
            foreach (var seat in seats)
            {
                var curTableStatus = seat.TableStatus;
                // The helper returns a colour name from the status and the TableStatusEnabled
                // setting, which is awaited again for every seat.
                var tableFillColor = new SolidColorBrush(System.Drawing.Color.FromName(PosExtensions.SeatingChartHelpers.ColorFromTableStatus((LormeTia.Enums.TableStatus)curTableStatus, await vm().GetBooleanSetting("TableStatusEnabled"))));
                Color tableStrokeColor = System.Drawing.Color.FromName("White");
                var tableStrokeColorB = new SolidColorBrush(tableStrokeColor);
                var tableShape = new Grid();
                // Each stencil string is parsed as path markup. The paths share one grid cell, so
                // they draw on top of each other.
                foreach (var s in Stencils.StencilFromKey(seat.StyleKey))
                {
                    var p = new Path
                    {
                        Data = (Geometry)new PathGeometryConverter().ConvertFromInvariantString(s),
                        Aspect = Stretch.Uniform,
                        Fill = tableFillColor,
                        Stroke = tableStrokeColorB,
                        StrokeThickness = 1
                    };
                    tableShape.Children.Add(p);
                }
                if (seat.ShowCaption.GetValueOrDefault())
                {
                    var captionLabel = new Label
                    {
                        Text = seat!.TableCaption,
                        FontAttributes = FontAttributes.Bold,
                        FontSize = seat.TimeElapedText is { Length: > 0 } ? 10 : 18,
                        TextColor = tableStrokeColor,
                        VerticalOptions = LayoutOptions.Center,
                        HorizontalOptions = LayoutOptions.Center
                    };
                    tableShape.Children.Add(captionLabel);
                }
                if (seat.ImageOnly.GetValueOrDefault())
                {
                    tableShape.WidthRequest = (int)(seat.ImageW ?? 0) - 5;
                    tableShape.HeightRequest = (int)(seat.ImageH ?? 0) - 5;
                    // The position is applied as a scaled margin. For example, PositionX 200 gives
                    // a left margin of 180.
                    tableShape.Margin = new Thickness((int)(seat.PositionX ?? 0) * 0.9, (int)(seat.PositionY ?? 0) * 0.9, 0, 0);
                    roomLayout.Children.Add(tableShape);
                }
                else
                {
                    // The transparent background lets the drawn shape show through. The seat id is
                    // passed to the command as a string.
                    var tableButton = new SfButton
                    {
                        BackgroundColor = Color.Transparent,
                        WidthRequest = (int)(seat.ImageW ?? 0) - 5,
                        HeightRequest = (int)(seat.ImageH ?? 0) - 5,
                        Margin = new Thickness((int)(seat.PositionX ?? 0) * 0.9, (int)(seat.PositionY ?? 0) * 0.9, 0, 0),
                        Command = vm().TableSelectedCommand,
                        CommandParameter = seat.SeatingChartId.ToString(),
                        Content = tableShape,
                    };
                    roomLayout.Children.Add(tableButton);
                }
            }
            return true;
        }
        catch (Exception e)
        {
            Crashes.TrackError(e);
            return false;
        }
    }

    public async Task<bool> SetPermissionAndLoadRoom(int orderTypeId, bool calledFromOrderEntryScreen)
    {
        try
        {
            // Room tables are loaded only for calls from order entry. Otherwise the method just
            // returns true.
            if (calledFromOrderEntryScreen)
            {
                vm().CallingFunction = SeatingChartCallingFunction.ChangeTable;
                await LoadRoomTables(vm().SelectedRoomId);
            }
            return true;
        }
        catch (Exception e)
        {
            Crashes.TrackError(e);
            return false;
        }
    }

    /// <summary>
    /// If the cast throws, the error is reported and a fresh view model, not bound to this page, is
    /// returned.
    /// </summary>
    public SeatingChartXamarinViewModel vm()
    {
        try
        {
            return (SeatingChartXamarinViewModel)BindingContext;
        }
        catch (Exception e)
        {
            Crashes.TrackError(e);
            return new SeatingChartXamarinViewModel();
        }
    }

        private SeatingChartXamarinViewModel _viewModel => (SeatingChartXamarinViewModel)BindingContext;

    
    }
