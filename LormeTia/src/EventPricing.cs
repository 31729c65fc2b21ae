/*
 * Maps one row of the EventPricing table and nests two enums beside it. ButtonText is NotMapped,
 * so it is never read from or written to the table.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the EventPricing table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("EventPricing")]
    public class EventPricing : INotifyPropertyChanged
    {
        /// <summary>
        /// Has one member, ManualEvent, which takes the value 0.
        /// </summary>
        public enum EventType
        {
            ManualEvent,
        }

        /// <summary>
        /// Members are numbered in declaration order: All is 0, Table is 1 and CounterService is 2.
        /// Reordering or inserting members changes those numbers.
        /// </summary>
        public enum EventMenuType
        {
            All,
            Table,
            CounterService,
        }

        [Key]
        public int EventId { get; set; }
        [StringLength(200)]
        public string EventName { get; set; }
        public bool? Disable { get; set; }
        public int? MenuType { get; set; }
        public double? AddAmount { get; set; }
        [NotMapped]
        public string ButtonText { get; set; }
        public DateTime? FinishDateTime { get; set; }
        public int? SpecialType { get; set; }
        public DateTime? StartDateTime { get; set; }
        public bool? ShowOnManagerScreen { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
