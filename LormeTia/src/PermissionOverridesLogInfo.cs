/*
 * Entity for the PermissionOverridesLog table, named in AppDBContext, recording a permission name
 * with a user id, an override user id, a granted flag, a station id and a time. TimeStamp defaults
 * to the local time at construction, and PosStationId defaults to 1. The NotMapped strings hold
 * display, store and merchant values that never reach the table.
 */
using SettingsHelpers;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;

public class PermissionOverridesLogInfo
{
    [Key]
    public int Id { get; set; }
    public int PosStationId { get; set; } = 1;
    public string PermissionName { get; set; } = string.Empty;
    public int UserId { get; set; }
    public int OverrideUserId { get; set; }
    public bool IsGranted { get; set; }
    public bool Archived { get; set; }
    /// <summary>
    /// No initializer sets this property, so it stays Guid.Empty unless assigned.
    /// </summary>
    public Guid RowGuid { get; set; }
    public bool? IsSynced { get; set; }
    /// <summary>
    /// When EF loads a row, it overwrites this default with the stored value.
    /// </summary>
    public DateTime TimeStamp { get; set; } = DateTime.Now;


    [NotMapped]
    public string UserName { get; set; } = string.Empty;

    [NotMapped]
    public string OverrideUserName { get; set; } = string.Empty;

    [NotMapped]
    public string PermissionNameFormatted { get; set; } = string.Empty;

    [NotMapped]
    public string IsGrantedText { get; set; } = string.Empty;

    [NotMapped]
    public string StoreId { get; set; } = string.Empty;

    [NotMapped]
    public string MerchantId { get; set; } = string.Empty;


}
