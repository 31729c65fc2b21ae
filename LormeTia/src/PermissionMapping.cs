using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the PermissionMapping table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("PermissionMapping")]
    public class PermissionMapping : INotifyPropertyChanged
    {
        [Key]
        public int PermissionMapId { get; set; }
        public double? Salary { get; set; }
        public double? BasePay { get; set; }
        public bool? DefaultPermission { get; set; }
        public int? PayType { get; set; }
        public int? PermissionId { get; set; }
        [NotMapped]
        public string PermissionName { get; set; }
        public int? UserId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
