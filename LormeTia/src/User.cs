/*
 * Maps a user onto the Users table, keyed by UserId. Names, contact numbers, insurance and licence
 * ids, and the permission and language ids are string or nullable columns. The name variants,
 * current permission, clock-in state, cash drawer assignment and store and merchant ids are
 * NotMapped members kept out of the table. The constructor fixes the starting sync state of each
 * new instance.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    /// <summary>
    /// One row of the Users table; the NotMapped members are filled by the code that reads it.
    /// </summary>
    [Table("Users")]
    public class User : INotifyPropertyChanged
    {
        public User()
        {
            // A new Guid per instance, so two users built in code never share a RowGuid, even
            // before either is saved.
            RowGuid = Guid.NewGuid();
            // Starts at false rather than null, which would be the default for a bool?.
            IsSynced = false;
            // Not a column, so this object is what it holds unless code replaces it; a new User
            // never has a null TipsDeclaration.
            TipsDeclaration = new TipsDeclarationInfo();
        }

        [Key]
        public int UserId { get; set; }
        public string AlternatePhone { get; set; }
        public string AutoInsuranceCompany { get; set; }
        public string AutoInsuranceId { get; set; }
        [NotMapped]
        public int CashDrawerAssignment { get; set; }
        public string Country { get; set; }
        [NotMapped]
        public Permission CurrentPermission { get; set; }
        [NotMapped]
        public int CurrentPermissionId { get; set; }
        public bool? Disable { get; set; }
        public string DriverLicenseId { get; set; }
        public string EmailAddress { get; set; }
        public string FaxNumber { get; set; }
        public string FirstName { get; set; }
        [NotMapped]
        public string FullNameFirstLast { get; set; }
        [NotMapped]
        public string FullNameLastFirst { get; set; }
        [NotMapped]
        public bool IsClockedIn { get; set; }
        public int? LanguageId { get; set; }
        public string LastName { get; set; }
        public int? LoginId { get; set; }
        public string MobilePhone { get; set; }
        [NotMapped]
        public string NameFirstLastInitial { get; set; }
        public string PagerNumber { get; set; }
        public string PagerPin { get; set; }
        [NotMapped]
        public int PermissionCount { get; set; }
        public int? PermissionId { get; set; }
        public string Salutation { get; set; }
        public string Suffix { get; set; }
        public string ThirdPartyId { get; set; }
        public bool? TimeClockMandatory { get; set; }
        [NotMapped]
        public TipsDeclarationInfo TipsDeclaration { get; set; }
        public string iButtonSN { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
        [NotMapped]
        public string MerchantId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
