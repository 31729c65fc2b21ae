/*
 * Entity for one sent text message, holding the phone, message body, sending user's id, a Sid
 * string and a timestamp.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public partial class SmsLogInfo
    {
        [Key]
        public int Id { get; set; }
public string? Phone { get; set; }
public string? Message { get; set; }
public int UserId { get; set; }
public string? Sid { get; set; }
public DateTime TimeStamp { get; set; }
        /// <summary>
        /// UserName is not a table column, so it is filled in after loading, not read from the row.
        /// </summary>
        [NotMapped]
        public string UserName { get; set; }
    }
}
