/*
 * Holds one timesheet row for an employee hours report. It covers gratuity splits, tipable sales,
 * shift and break times, hourly pay, overtime hours and labor cost, each an independent property.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class EmployeeHoursReportInfo
    {
		/// <summary>
		/// [Key] marks TimeSheetId as the identifying property for frameworks that read data
		/// annotations. It is the only property in these report types that carries this attribute.
		/// </summary>
		[Key]
		public int TimeSheetId { get; set; }
		public int UserId { get; set; }
		public double GratuitiesCash { get; set; }
		public double GratuitiesNonCash { get; set; }
		/// <summary>
		/// GratuitiesTotal is stored, not derived: nothing here keeps it equal to GratuitiesCash
		/// plus GratuitiesNonCash, so values of 5 and 3 do not force 8.
		/// </summary>
		public double GratuitiesTotal { get; set; }
		public double TipableSales { get; set; }
		public string Permission { get; set; }
		public string FirstName { get; set; }
		public string MiddleName { get; set; }
		public string LastName { get; set; }
		public DateTime ShiftStart { get; set; }
		public DateTime ShiftEnd { get; set; }
		public double ShiftDuration { get; set; }
		public int BreaksCount { get; set; }
		public double BreaksDuration { get; set; }
		public string BreaksDescription { get; set; }
		public double HourlyPay { get; set; }
		public double OtHours1 { get; set; }
		public double OtHours2 { get; set; }
		public double LaborCost { get; set; }
    }
}
