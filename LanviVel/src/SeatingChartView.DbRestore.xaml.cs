/*
 * Reads the seating chart rows stored for one room and, for each row, turns its table status into
 * a solid fill brush and its style key into a group of path geometries. Any exception is reported
 * to App Center Crashes and becomes a false result.
 */
using LormeTia;
using NormeVia;
using NormeVia.ViewModels.Base;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Xamarin.Forms;
using Xamarin.Forms.Shapes;
using Xamarin.Forms.Xaml;
using Microsoft.AppCenter.Crashes;
using LanviVel.SeatingChart;


namespace LanviVel.Views
{

    public partial class SeatingChartView : ContentPage
    {
        async Task<bool> RestoreSeatingChartFromDb(int seatingChartId)
        {
            try
            {
                var converter = new ColorTypeConverter();
                var repository = new Repository();
                // The id is matched against RoomID; if no rows match, the loop is skipped and the
                // method still returns true.
                var seatingChartDetails = repository.SeatingChartDetails.Where(x => x.RoomID == seatingChartId).ToList();
                foreach (var detail in seatingChartDetails)
                {
                    var tableStatus = detail.TableStatus;
                    // The color depends on the status and on the TableStatusEnabled setting, which
                    // is awaited again for every row.
                    string colorFromTableStatus =
                    PosExtensions.SeatingChartHelpers.ColorFromTableStatus ((LormeTia.Enums.TableStatus)tableStatus, await vm().GetBooleanSetting("TableStatusEnabled"));

                    var brush = new SolidColorBrush((Color)converter.ConvertFromInvariantString(colorFromTableStatus));
                    var data = new GeometryGroup();

                    List<string> stencils = LanviVel.SeatingChart.Stencils.StencilFromKey(detail.StyleKey);

                    foreach (var item in stencils)
                    {
                        // Each stencil string is parsed as path markup into one child of the
                        // group.
                        data.Children.Add((Geometry)new PathGeometryConverter().ConvertFromInvariantString(item));
                    }

                }
                return true;
            }
            catch (Exception  ex)
            {
                // Failures are logged rather than rethrown, so callers only see false.
                Crashes.TrackError(ex);
                return false;
            }
        }
    }
}
