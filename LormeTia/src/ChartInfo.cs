/*
 * Groups plain data holders for charts and sales reports, where each object is one row: sales
 * totals by server, hour, station, order type or business day, open bar tabs, and inventory usage.
 * None of these classes computes anything; totals, averages and percentages are stored as given.
 * ChartInfo has no members.
 */
namespace LormeTia;

public class InventoryUsageChartData
	{
		public int InventoryItemId { get; set; }

		public double QuantityUsed { get; set; }

		public double Cost { get; set; }
	}

	public class ChartInfo
	{
	}

	public class ChartOpenBarTabsInfo
	{
		public int OrderId { get; set; }

		public string BarTabName { get; set; }

		public double TotalSales { get; set; }

		public double MaximumTabAmount { get; set; }

		public double GrandTotal { get; set; }

		public double PercentOfMaximum { get; set; }
	}

	public class ChartSalesByServerInfo
	{
		public int UserId { get; set; }

		public string ServerName { get; set; }

		public double TotalSales { get; set; }
	}

	public class ChartSalesByHourInfo
	{
		public string HourLabel { get; set; }

		public double TotalSales { get; set; }
	}

	public class ChartSalesByPosStationInfo
	{
		public string StationName { get; set; }

		public double TotalSales { get; set; }
	}

	public class ChartSalesByOrderTypeInfo
	{
		public string OrderType { get; set; }

		public int OrderTypeId { get; set; }

		public double TotalSales { get; set; }

		public double GuestAverage { get; set; }

		public double OrderAverage { get; set; }

		public int GuestCount { get; set; }

		public int OrderCount { get; set; }

		/// <summary>
		/// PercentText is an int, so any fraction is lost when a percentage is stored here, e.g.
		/// 33.7 cast to int becomes 33.
		/// </summary>
		public int PercentText { get; set; }
	}

	public class ChartSalesByDayInfo
	{
		public string BusinessDate { get; set; }

		public double TotalSales { get; set; }

		public double GuestAverage { get; set; }

		public double OrderAverage { get; set; }

		public int GuestCount { get; set; }

		public int OrderCount { get; set; }
	}
