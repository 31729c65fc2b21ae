/*
 * Entity for one store that a call center works with. It holds identity, contact details, opening
 * and closing times, seven day flags, and sync state kept in RowGuid and IsSynced.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia;

public class CallCenterStore
{
    /// <summary>
    /// Id is the database key, while StoreID is a separate text identifier.
    /// </summary>
    [Key]
    public int Id { get; set; }

    public string? StoreID { get; set; }

    public string? StoreName { get; set; }

    public string? Address { get; set; }

    public string? Phone { get; set; }

    public bool EnforceHours { get; set; }

    public DateTime OpenTime { get; set; }

    public DateTime CloseTime { get; set; }

    public string? OpenHoursDesc { get; set; }

    public bool Day1 { get; set; }

    public bool Day2 { get; set; }

    public bool Day3 { get; set; }

    public bool Day4 { get; set; }

    public bool Day5 { get; set; }

    public bool Day6 { get; set; }

    public bool Day7 { get; set; }

    public Guid RowGuid { get; set; }

    public bool IsSynced { get; set; }

    public string? MerchantId { get; set; }

    /// <summary>
    /// NotMapped keeps Email out of the database mapping, so it is held in memory only.
    /// </summary>
    [NotMapped]
    public string? Email { get; set; }
}
