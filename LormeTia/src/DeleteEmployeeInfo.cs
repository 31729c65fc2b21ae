/*
 * A plain record of one user's name and counts of time sheets, action logs, orders and
 * transactions; it computes nothing.
 */
using LormeTia;

namespace LormeTia
{
    public class DeleteEmployeeInfo
    {
        public int UserId { get; set; }
        public string Name { get; set; }
        public int TimeSheetCount { get; set; }
        public int EmployeeActionsLogCount { get; set; }
        public int OrdersCount { get; set; }
        public int TransactionsCount { get; set; }
    }
}
