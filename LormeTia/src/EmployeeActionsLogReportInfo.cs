/*
 * Holds one logged employee action: the user's id and three name parts, an action description, its
 * timestamp, and ticket and station ids.
 */
using System;

namespace LormeTia
{
    public class EmployeeActionsLogReportInfo
    {
		public int UserId { get; set; }
		public string LastName { get; set; }
		public string FirstName { get; set; }
		public string MiddleName { get; set; }
		public string ActionDescription { get; set; }
		public DateTime TimeDateStamp { get; set; }
		public int TicketId { get; set; }
		public int PosStationId { get; set; }
    }
}
