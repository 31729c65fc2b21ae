/*
 * Entity recording one logged exchange as text: a transaction type, the request and response
 * bodies and a status string, with a timestamp and an integer Id key.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public partial class SevenShiftsLogInfo
    {
        [Key]
        public int Id { get; set; }

        public string? TransactionType { get; set; }
        public string? Request { get; set; }
        public string? Response { get; set; }
        public string? Status { get; set; }
        
        public DateTime TimeStamp { get; set; }
    }
}
