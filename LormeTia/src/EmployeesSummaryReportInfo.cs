/*
 * Holds one employee record for a staff summary report: names, login and user ids, card track
 * data, driver licence and insurance details, pay rate id, address, birth date, national id,
 * release status, language id and notes.
 */
using System;

namespace LormeTia

{
    public class EmployeesSummaryReportInfo
    {
        public string LastName { get; set; }
        public string FirstName { get; set; }
        public string MiddleName { get; set; }
        public bool Disabled { get; set; }
        public DateTime DateHired { get; set; }
        public string UserName { get; set; }
        public int LoginId { get; set; }
        public int UserId { get; set; }
        public string CardTrackData { get; set; }
        public string DriverLicenseId { get; set; }
        /// <summary>
        /// The licence and insurance expiry fields are strings, while DateHired, Birthdate and
        /// DateReleased are DateTime. The two groups need different handling when they are
        /// formatted or compared.
        /// </summary>
        public string DriverLicenseExpires { get; set; }
        public string AutoInsuranceCompany { get; set; }
        public string AutoInsuranceId { get; set; }
        public string AutoInsuranceExpires { get; set; }
        public int PayRateId { get; set; }
        public bool ScheduleMandatory { get; set; }
        public bool TimeClockMandatory { get; set; }
        public string AddressStreet { get; set; }
        public string AddressLine2 { get; set; }
        public string City { get; set; }
        public string Region { get; set; }
        public string PostalCode { get; set; }
        public string Phone { get; set; }
        public DateTime Birthdate { get; set; }
        public string NationalIdNumber { get; set; }
        public bool Released { get; set; }
        /// <summary>
        /// DateReleased is a non-nullable DateTime, so it holds DateTime.MinValue unless it is
        /// assigned. It is stored separately from the Released flag, and nothing links the two.
        /// </summary>
        public DateTime DateReleased { get; set; }
        public string ReasonReleased { get; set; }
        public int LanguageId { get; set; }
        public string Notes { get; set; }
    }
}
