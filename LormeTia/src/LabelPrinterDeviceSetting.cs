/*
 * Maps one row of the LabelPrinterDeviceSettings table, keyed by Id, holding a printer's names,
 * its font settings and up to 2000 characters of Template text. Unlike several sibling classes,
 * StoreId and MerchantId here are mapped columns, not in-memory values.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the LabelPrinterDeviceSettings table.
    /// </summary>
    [Table("LabelPrinterDeviceSettings")]
    public class LabelPrinterDeviceSetting : INotifyPropertyChanged
    {
        /// <summary>
        /// Gives each new object a unique RowGuid and sets IsSynced to false rather than null.
        /// </summary>
        public LabelPrinterDeviceSetting()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int Id { get; set; }
        public int? LabelPrinterId { get; set; }
        [StringLength(255)]
        public string PrinterName { get; set; }
        [StringLength(255)]
        public string FriendlyName { get; set; }
        public bool? IsEnabled { get; set; }
        [StringLength(50)]
        public string FontName { get; set; }
        public int? FontSize { get; set; }
        public bool? FontBold { get; set; }
        [StringLength(2000)]
        public string Template { get; set; }
        /// <summary>
        /// 36 characters exactly fits a Guid written in its usual hyphenated form: 32 hex digits
        /// plus 4 hyphens.
        /// </summary>
        [StringLength(36)]
        public string StoreId { get; set; }
        [StringLength(36)]
        public string MerchantId { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
