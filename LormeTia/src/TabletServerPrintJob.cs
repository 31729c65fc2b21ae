/*
 * Defines a print job entity with a target printer, report text, document name, a printed flag and
 * a timestamp.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class TabletServerPrintJob
    {
        /// <summary>
        /// Key marks Id as the entity's primary key.
        /// </summary>
        [Key]
        public Int32 Id { get; set; }

        public Int32 PrinterId { get; set; }
        public String ReportText { get; set; }
        public String DocumentName { get; set; }
        public Boolean IsPrinted { get; set; }
        public DateTime TimeStamp { get; set; }
    }
}
