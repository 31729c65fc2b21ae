/*
 * Declares data-transfer classes that bundle the arguments for point-of-sale operations:
 * time-sheet editing, user login, order submission, saving discounts, printing prep tickets,
 * splitting an order by item, and sending an email. They carry no behaviour; a caller fills one
 * object and passes it as a single unit. SplitByItemDTO nests SubmitOrderDTO instances, one per
 * resulting order. Some properties are given initial values so they start non-null, while the rest
 * start as null or zero.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using LormeTia;

namespace LormeTia
{
    public class TimeSheetEditorDataDTO
    {
        public List<Permission> PermissionsList { get; set; }
        public List<User> UsersList { get; set; }
        public DescriptionIntegerValuePair SelectedOrderBy { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public DateTime BusinessDayStartTime { get; set; }
        /// <summary>
        /// The two overtime thresholds and their rates are separate doubles; nothing here checks
        /// that the second threshold exceeds the first or that rates are positive.
        /// </summary>
        public double OvertimeHours1 { get; set; }
        public double OvertimeHoursRate1 { get; set; }
        public double OvertimeHours2 { get; set; }
        public double OvertimeHoursRate2 { get; set; }
        public int PermissionId { get; set; }
        public int UserId { get; set; }
        public bool OpenShiftsOnly { get; set; }
        public string HoursText { get; set; }
        public string ClockInText { get; set; }
        public string ClockOutText { get; set; }
        public string StillClockedInText { get; set; }
        public string LaborCostText { get; set; }
        public string CashTipsText { get; set; }
    }

    /// <summary>
    /// The four credential strings default to empty rather than null, so code reading them can
    /// compare or measure them without a null check unless a caller assigns null explicitly.
    /// </summary>
    public class UserLoginDTO
    {
        public Enums.LoginMethod LoginMethod { get; set; }
        public int LoginId { get; set; }

        public string
        UserName
        { get; set; } = ""
        ;

        public string
        Password
        { get; set; } = ""
        ;

        public string
        CardSwipe
        { get; set; } = ""
        ;

        public string
        IButtonSn
        { get; set; } = ""
        ;

        public int UserId { get; set; }
        public bool DebugLogEnabled { get; set; }
    }

    public class SubmitOrderDTO
    {
        public Ticket Order { get; set; }
        public List<TicketDetail> OrderDetails { get; set; }
        public bool KeepOriginalUserOnRecall { get; set; }
        public double RoundFactor { get; set; }
        public bool AutoSettleFractionalBalance { get; set; }
        public bool AutoSettleOrdersWithNoTransactions { get; set; }
        public bool CombineTicketItems { get; set; }
        public bool IsSplitOrder { get; set; }
        public bool IsCombineOrder { get; set; }
        public int OriginalOrderId { get; set; }
        public int GuestId { get; set; }
        public int MaximumTicketDetailsId { get; set; }
        public string SplitByGuestText { get; set; }
        public int UserId { get; set; }
        public int SplitVoidReasonId { get; set; }
    }

    public class SaveDiscountsDTO
    {
        public int OrderId { get; set; }
        public IEnumerable<DiscountsLog> Discounts { get; set; }
    }

    /// <summary>
    /// Every reference-typed property here (OrderInfo, GuestCheck, the three settings objects and
    /// the device list) is created eagerly, so a freshly built instance has no null members, and
    /// the booleans start false.
    /// </summary>
    public class PrintPrepTicketsDTO
    {
        public Ticket OrderInfo
        { get; set; } = new Ticket()
        ;

        public List <GuestCheck> GuestCheck
        { get; set; } = new List <GuestCheck>()
        ;

        public bool VatTax { get; set; }
        public LabelPrinterSettings LabelPrinterSettings { get; set; } = new LabelPrinterSettings();

        public PhoneFormatSettings PhoneFormatSettings
        { get; set; } = new PhoneFormatSettings()
        ;

        public bool RemovedItemsOnly { get; set; }
        public PrepPrinterSettings PrepPrinterSettings
        { get; set; } = new PrepPrinterSettings()
        ;

        public List <LabelPrinterDeviceSetting> LabelPrinterDeviceSettings
        { get; set; } = new List <LabelPrinterDeviceSetting>()
        ;

        public bool IsTablet { get; set; }
    }

    public class SplitByItemDTO
    {
        /// <summary>
        /// Holds the current order plus up to four further orders; since none is initialized here,
        /// slots not used by a split can stay null.
        /// </summary>
        public SubmitOrderDTO CurrentOrderInfo { get; set; }
        public SubmitOrderDTO SplitByItem2OrderInfo { get; set; }
        public SubmitOrderDTO SplitByItem3OrderInfo { get; set; }
        public SubmitOrderDTO SplitByItem4OrderInfo { get; set; }
        public SubmitOrderDTO SplitByItem5OrderInfo { get; set; }
        public int UserId { get; set; }
        public int SplitVoidReasonId { get; set; }
    }
    /// <summary>
    /// ToEmail is a single string, and nothing here splits or validates it as one or several
    /// addresses.
    /// </summary>
    public class EmailInfo
    {
        public string FromEmailAddress { get; set; }
        public string FromEmailName { get; set; }
        public string ToEmail { get; set; }
        public string Subject { get; set; }
        public string Message { get; set; }
    }
}
