/*
 * Declares plain data-transfer classes that carry parameters and results between callers and
 * services for cash drawers, reports, time sheets, schedules, gift cards, transactions and
 * settings. None has a constructor or any logic, so every reference-typed property, including the
 * lists, is null and every number is zero until a caller sets it. Several classes are nested
 * inside DataServiceDTOs, which has no members of its own and serves only as a naming scope, so
 * code reaches them as DataServiceDTOs.Name. Dates are DateTime in the top-level classes but
 * strings in most nested ones, so the code that fills or reads those strings does any parsing or
 * formatting.
 */
using System;
using System.Collections.Generic;

namespace LormeTia
{

    /// <summary>
    /// Numeric values such as StartAmount and PosStationId sit beside string properties with
    /// similar names; nothing links them, so a caller that changes one must set the other itself.
    /// </summary>
    public class CashDrawerResetSummaryDTO
    {
        public int CashDrawerId { get; set; }
        public bool VatTax { get; set; }
        public string PosStationText { get; set; }
        public string StartAmountText { get; set; }
        public string DrawerText { get; set; }
        public string DrawerReportText { get; set; }
        public string DrawerStartText { get; set; }
        public MiniReportHeaderText MiniReportHeaderText { get; set; }
        public int PosStationId { get; set; }
        public double StartAmount { get; set; }
        public bool CashDrawerReportTransactions { get; set; }

        public bool CashDrawerReportNonCashTransactions { get; set; }
        public bool CashDrawerReportVoidedTransactions { get; set; }

    }

    public class EmailEndOfDayReportDTO
    {
        public string EmailSubject { get; set; }
        public string ReportText { get; set; }
        /// <summary>
        /// Recipients is a single string rather than a list, so the code that sets and reads it
        /// decides how several addresses are separated.
        /// </summary>
        public string Recipients { get; set; }
    }

    public class ClockInDTO
    {
        public int UserId { get; set; }
        public PermissionMapping PermissionMap { get; set; }
    }

    public class CreateEndOfDayReportParamsDTO
    {
        public bool VatTax { get; set; }
        public bool EndOfDayIncludeScheduledOrders { get; set; }
        public MiniReportHeaderText HeaderText { get; set; }
        public bool ReportsIncludeGratuities { get; set; }
        public bool ReportsIncludeDeliveryCharges { get; set; }
        public bool ReportsIncludeSurcharges { get; set; }
    }

    public class PrintCreditCardSignatureSlipDTO
    {
        public int OrderId { get; set; }
        public bool Reprint { get; set; }
        public int TransactionId { get; set; }
        public CreditCardSignatureSlipSettings CreditCardSignatureSlipSettings { get; set; }
        public ReceiptPrinterSettings ReceiptPrinterSettings { get; set; }
        /// <summary>
        /// The property has the enum type, so an int cast to that type is stored even if it matches
        /// no named member.
        /// </summary>
        public Enums.eSignatureSlipType SignatureSlipType { get; set; }
        public bool IsTablet { get; set; }
    }

    public class RemoteDisplayLoadTicketsDTO
    {
        public string OrderTypesQuery { get; set; }
        public int PrepPrinterId { get; set; }
        /// <summary>
        /// Null until assigned; a reader that iterates it must handle a null list as well as an
        /// empty one.
        /// </summary>
        public List<int> RemoteDisplayLogIDs { get; set; }
    }

    public class SummaryListDTO
    {
        public bool IsCurrentBusinessDay { get; set; }
        public SummaryDates SummaryDates { get; set; }
        public bool VatTax { get; set; }
        public double RoundFactor { get; set; }
        public string Filters { get; set; }
        public int RowCount { get; set; }
        public int OrderId { get; set; }
        public bool IsDriver { get; set; }
    }

    public class ReportRecordSourceDTO
    {
        public string ReportName { get; set; }
        /// <summary>
        /// The query travels as plain text beside its report name and dates; this class neither
        /// checks nor changes it.
        /// </summary>
        public string Sql { get; set; }
        public DateTime QueryDate { get; set; }
        public DateTime BusinessDayStartTime { get; set; }
    }

    public class SaveMenuItemImageDTO
    {
        public int ItemId { get; set; }
        public Enums.eItemTypeId ItemType { get; set; }
        /// <summary>
        /// The auto-property returns the same array instance it was given, so changes made through
        /// either reference are visible through both.
        /// </summary>
        public byte[] BitMapImage { get; set; }

    }

    public class TimeSheetDTO
    {
        public User User { get; set; }
        public List<Permission> PermissionsList { get; set; }
        public DateTime TimeShiftStart { get; set; }
        public DateTime TimeShiftEnd { get; set; }
        public DateTime BusinessDayStartTime { get; set; }
        /// <summary>
        /// OvertimeHours1/Rate1 and OvertimeHours2/Rate2 are independent doubles; nothing here
        /// requires the second pair to exceed the first or any rate to be positive.
        /// </summary>
        public double OvertimeHours1 { get; set; }
        public double OvertimeHoursRate1 { get; set; }
        public double OvertimeHours2 { get; set; }
        public double OvertimeHoursRate2 { get; set; }
        public string HoursText { get; set; }
        public string ClockInText { get; set; }
        public string ClockOutText { get; set; }
        public string StillClockedInText { get; set; }
        public string LaborCostText { get; set; }
        public string CashTipsText { get; set; }

    }

    public class PriceRuleDTO
    {
        public int OrderTypeId { get; set; }
        public int PosStationId { get; set; }
        public int LoyaltyCardId { get; set; }
        public int CustomerTypeId { get; set; }
        public double OrderTotal { get; set; }
        public List<PriceRule> PriceRules { get; set; }
    }

    public class SaveNewGiftCardDTO
    {
        public GiftCard GiftCardInfo { get; set; }
        public double Amount { get; set; }
        public int PosStationId { get; set; }
    }

    public class ScheduleDTO
    {
        public User User { get; set; }
        public List<Permission> PermissionsList { get; set; }
        public DateTime ScheduleStart { get; set; }
        public DateTime ScheduleEnd { get; set; }
        public DateTime BusinessDayStartTime { get; set; }
        public string NotesText { get; set; }
        public string NoNotesText { get; set; }
        public string LaborCostText { get; set; }

    }
    public class LoadActivityLogDTO
    {
        public User User { get; set; }
        /// <summary>
        /// SelectedUserAction is a separate reference and does not have to be one of the items in
        /// UserActionsList.
        /// </summary>
        public List<DescriptionIntegerValuePair> UserActionsList { get; set; }
        public DescriptionIntegerValuePair SelectedUserAction { get; set; }
        public DateTime UserActionsStart { get; set; }
        public DateTime UserActionsEnd { get; set; }
        public DateTime BusinessDayStartTime { get; set; }
        public string StationText { get; set; }
        public string OrderIdText { get; set; }

    }

    public class ScheduleDataDTO
    {
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public DateTime BusinessDayStartTime { get; set; }
        /// <summary>
        /// QueryDateMode and IsCalendarMode are plain values; the code that reads them defines what
        /// each integer mode means.
        /// </summary>
        public int QueryDateMode { get; set; }
        public string TxtLaborCost { get; set; }
        public int UserId { get; set; }
        public int PermissionId { get; set; }
        public bool IsCalendarMode { get; set; }
        /// <summary>
        /// These are IEnumerable rather than List, so a caller may pass a lazily evaluated sequence
        /// that runs again each time it is enumerated.
        /// </summary>
        public IEnumerable<User> UsersList { get; set; }
        public IEnumerable<Permission> PermissionsList { get; set; }
        public string ShiftNotFoundText { get; set; }
    }
    public class SaveTransactionDTO
    {
        /// <summary>
        /// Unlike the other classes, these properties have lower camel case names; reflection or
        /// serialization that matches names case-sensitively must use this exact casing.
        /// </summary>
        public int transactionTypeId { get; set; }
        public double txAmount { get; set; }
        public double txAmountTendered { get; set; }
        public int checkNumber { get; set; }
        public double gratuityAmount { get; set; }
        public Ticket currentOrder { get; set; }
        public int currentUserCashDrawerId { get; set; }
        public bool autoSettleFractionalBalance { get; set; }
        public bool autoSettleOrdersWithNoTransactions { get; set; }
        public int extAuthCode { get; set; }
        public int PosStationId { get; set; }
        /// <summary>
        /// These doubles are nullable, so null (no value supplied) stays distinct from an explicit
        /// 0.0; readers must check HasValue before using the amount.
        /// </summary>
        public double? CashDiscount { get; set; }
        public double? CreditCardFees { get; set; }
    }

    public class SqlServerScriptExecuteDTO
    {
        public SqlScript SqlScript { get; set; }
        public bool UseMasterDb { get; set; }
    }

    /// <summary>
    /// Holds no members of its own; the nested types are independent of each other and of any
    /// instance of this class.
    /// </summary>
    public class DataServiceDTOs
    {
        public class SaveCustomerAccountPaymentDTO
        {
            public int UserId { get; set; }
            public int CustomerId { get; set; }
            public int CustomerAccountId { get; set; }
            public double Amount { get; set; }
            public double RoundFactor { get; set; }
            public int OrderTypeId { get; set; }
            public int PosStationId { get; set; }
            public int CustomerDetailsId { get; set; }
        }

        public class HouseAccountTransactionReportDTO
        {
            public int CustomerAccountId { get; set; }
            public DateTime StartDate { get; set; }
            /// <summary>
            /// StartDate and Previous60DaysOnly are both carried whatever the other holds; the
            /// reader of the object decides which one governs a query.
            /// </summary>
            public bool Previous60DaysOnly { get; set; }
        }

        public class SaveGratuityTimeClockDTO
        {
            public double DeclaredCashTips { get; set; }
            public double NonCashTips { get; set; }
            public double TipableSales { get; set; }
            public int TimeSheetId { get; set; }
        }

        public class CopyScheduleDTO
        {
            /// <summary>
            /// Dates travel as strings here, so whatever produces and parses them sets the expected
            /// format and culture.
            /// </summary>
            public string StartDate { get; set; }
            public string EndDate { get; set; }
            public int PermissionId { get; set; }
            public int UserId { get; set; }
            public int SelectedRange { get; set; }
        }
        public class ChartSalesByDayDTO
        {
            public int DayRange { get; set; }
            public bool VatTax { get; set; }
            public string BusinessDayStartTime { get; set; }
            public bool ReportsIncludeGratuities { get; set; }
        }

        public class GetGiftCardsServerLogDTO
        {
            /// <summary>
            /// This is the only default in these classes: TransactionType starts as "-" instead of
            /// null, so a reader sees that value when a caller never sets it.
            /// </summary>
            public string TransactionType { get; set; } = "-";
            public bool IsCurrentBusinessDay { get; set; }
            public bool ShowVoids { get; set; }
            public string BusinessDayStartTime { get; set; }
            public string StartDate { get; set; }
            public string FinishDate { get; set; }
        }


        public class PrintEmployeeScheduleDTO
        {
            public int UserId { get; set; }
            public string StartDate { get; set; }
            public string EndDate { get; set; }
        }

        public class TimeCardByUserDTO
        {
            /// <summary>
            /// TimeCardTimeClockDTO.BusinessWeekStartDay has the same name but is an int, while
            /// this one is a string, so copying between the two classes needs an explicit parse or
            /// format.
            /// </summary>
            public string BusinessWeekStartDay { get; set; }
            public int UserId { get; set; }
            public string UserFullName { get; set; }
            public string Title { get; set; }
            public string StartDate { get; set; }
            public string EndDate { get; set; }
            public bool IncludeHeader { get; set; }
            public bool IncludeShiftDetails { get; set; }
        }

        public class TimeCardTimeClockDTO
        {
            /// <summary>
            /// No range is enforced, so values outside whatever set the reader expects pass through
            /// unchanged.
            /// </summary>
            public int BusinessWeekStartDay { get; set; }
            public int UserId { get; set; }
            public string UserFullName { get; set; }
            public string Title { get; set; }
            public DateTime StartDate { get; set; }
            public DateTime EndDate { get; set; }
        }
    }
}
