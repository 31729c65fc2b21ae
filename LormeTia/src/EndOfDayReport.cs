/*
 * Maps one row of the EndOfDayReports table, with MiniReportId as the key. The constructor gives
 * each new object its own RowGuid and a false IsSynced. StoreId and MerchantId are NotMapped, so
 * they live only in memory.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the EndOfDayReports table.
    /// </summary>
    [Table("EndOfDayReports")]
    public class EndOfDayReport : INotifyPropertyChanged
    {
        /// <summary>
        /// Runs for every new instance, so a row built in code already has a unique RowGuid, and
        /// IsSynced is false instead of null.
        /// </summary>
        public EndOfDayReport()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int MiniReportId { get; set; }
        public bool? AutoPrintEndOfDay { get; set; }
        public int? ButtonImageId { get; set; }
        public int? ButtonPosition { get; set; }
        public bool? Disable { get; set; }
        public bool? IsSynced { get; set; }
        public int? ReportId { get; set; }
        public string ReportName { get; set; }
        public Guid RowGuid { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
