/*
 * Holds one employee record as plain settable properties, grouped by topic: identity and edit
 * sequence, names, job and supervisor, address, contact and emergency contacts, personnel and
 * eligibility details, billing, payroll, and sick and vacation accrual. No property is computed or
 * checked here. Many yes/no and numeric values are typed as string, and dates are non-nullable
 * DateTime.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class Employee
    {
        // Core identifiers
        public string Id { get; set; } // ListID
        public DateTime TimeCreated { get; set; } // TimeCreated
        public DateTime TimeModified { get; set; } // TimeModified
        /// <summary>
        /// Kept as a string that is copied as is; nothing in this class compares it or updates it
        /// when other properties change.
        /// </summary>
        public string EditSequence { get; set; } // EditSequence

        // Name information
        public string Name { get; set; } // Name
        /// <summary>
        /// A bool defaults to false, so an object built without setting this reads as inactive.
        /// </summary>
        public bool IsActive { get; set; } // IsActive
        public string Salutation { get; set; } // Salutation
        public string FirstName { get; set; } // FirstName
        public string MiddleName { get; set; } // MiddleName
        public string LastName { get; set; } // LastName

        // Job information
        public string JobTitle { get; set; } // JobTitle
        /// <summary>
        /// The supervisor is held as an id and a name in two separate strings, and nothing here
        /// keeps them matching.
        /// </summary>
        public string SupervisorId { get; set; } // SupervisorRefListID
        public string SupervisorName { get; set; } // SupervisorRefFullName
        public string Department { get; set; } // Department
        public string Description { get; set; } // EmployeeDesc
        /// <summary>
        /// Decimal, so an unset bonus reads as 0 rather than as missing.
        /// </summary>
        public decimal TargetBonus { get; set; } // TargetBonus

        // Address information
        public string Address1 { get; set; } // Address1
        public string Address2 { get; set; } // Address2
        public string City { get; set; } // Address3
        public string State { get; set; } // Address4
        public string PostalCode { get; set; } // Address5
        public string PrintAs { get; set; } // PrintAs

        // Contact information
        public string Phone { get; set; } // Phone
        public string Mobile { get; set; } // Mobile
        public string Pager { get; set; } // Pager
        public string PagerPIN { get; set; } // PagerPIN
        public string AltPhone { get; set; } // AltPhone
        public string Fax { get; set; } // Fax
        public string SSN { get; set; } // SSN
        public string Email { get; set; } // Email
        /// <summary>
        /// A single string rather than a list, so more than one extra contact has to fit into one
        /// value.
        /// </summary>
        public string AdditionalContacts { get; set; } // AdditionalContactRef

        // Emergency contacts
        public string EmergencyPrimaryContactName { get; set; } // EmergencyPrimaryContactInfo
        public string EmergencyPrimaryContactValue { get; set; } // EmergencyPrimaryContactValue
        public string EmergencyPrimaryContactRelation { get; set; } // EmergencyPrimaryContactRelation
        public string EmergencySecondaryContactName { get; set; } // EmergencySecondaryContactInfo
        public string EmergencySecondaryContactValue { get; set; } // EmergencySecondaryContactValue
        public string EmergencySecondaryContactRelation { get; set; } // EmergencySecondaryContactRelation

        // Employee type
        public string EmployeeType { get; set; } // EmployeeType
        /// <summary>
        /// This field and the flag-like fields after it, such as Exempt and KeyEmployee, are
        /// strings, so no type limits the values they can hold.
        /// </summary>
        public string PartOrFullTime { get; set; } // Status
        public string Exempt { get; set; } // Exempt
        public string KeyEmployee { get; set; } // KeyEmployee
        public string Gender { get; set; } // Gender
        /// <summary>
        /// Dates are non-nullable DateTime, so an unset one reads as DateTime.MinValue; for
        /// example, ReleasedDate for someone never released holds MinValue unless the filling code
        /// sets another value.
        /// </summary>
        public DateTime HiredDate { get; set; } // HiredDate
        public DateTime OriginalHireDate { get; set; } // OriginalHireDate
        public DateTime AdjustedServiceDate { get; set; } // AdjustedServiceDate
        public DateTime ReleasedDate { get; set; } // ReleasedDate
        public DateTime BirthDate { get; set; } // BirthDate

        // Citizenship and eligibility
        public string USCitizen { get; set; } // USCitizen
        public string Ethnicity { get; set; } // Ethnicity
        public string Disabled { get; set; } // Disabled
        public string DisabilityDesc { get; set; } // DisabilityDesc
        public string OnFile { get; set; } // OnFile
        public DateTime WorkAuthExpireDate { get; set; } // WorkAuthExpireDate
        public string USVeteran { get; set; } // USVeteran
        public string MilitaryStatus { get; set; } // MilitaryStatus

        // Employee management
        public string AccountNumber { get; set; } // AccountNumber
        public string Notes { get; set; } // Notes
        public string AdditionalNotes { get; set; } // AdditionalNotes

        // Billing
        public string BillingRateId { get; set; } // BillingRateRefListID
        public string BillingRateName { get; set; } // BillingRateRefFullName

        // Payroll settings
        public string PayrollPayPeriod { get; set; } // PayPeriod
        public string PayrollClassId { get; set; } // ClassRefListID
        public string PayrollClassName { get; set; } // ClassRefFullName
        /// <summary>
        /// Earnings are one string, not a list of pay items.
        /// </summary>
        public string Earnings { get; set; } // PayPeriodEarningRef
        /// <summary>
        /// A string, unlike the bool flags such as SickIsResettingHoursEachNewYear, so turning it
        /// into true or false is left to the code that reads it.
        /// </summary>
        public string PayrollUseTimeDataToCreatePaychecks { get; set; } // PayrollUseTimeDataToCreatePaychecks

        // Sick leave tracking
        public string SickHoursAvailable { get; set; } // SickHoursAvailable
        /// <summary>
        /// Hour counts are strings, so no relation between them is computed or checked here: with
        /// 40 accrued and 8 used, available is not set to 32 unless the filling code writes it.
        /// </summary>
        public string SickAccrualPeriod { get; set; } // SickAccrualPeriod
        public string SickHoursAccrued { get; set; } // SickHoursAccrued
        public string SickMaximumHours { get; set; } // SickMaximumHours
        public bool SickIsResettingHoursEachNewYear { get; set; } // SickIsResettingHoursEachNewYear
        public string SickHoursUsed { get; set; } // SickHoursUsed
        public DateTime SickAccrualStartDate { get; set; } // SickAccrualStartDate
        /// <summary>
        /// The vacation fields use the same layout and types as the sick-leave fields above.
        /// </summary>
        public string VacationHoursAvailable { get; set; } // VacationHoursAvailable
        public string VacationAccrualPeriod { get; set; } // VacationAccrualPeriod
        public string VacationHoursAccrued { get; set; } // VacationHoursAccrued
        public string VacationMaximumHours { get; set; } // VacationMaximumHours
        public bool VacationIsResettingHoursEachNewYear { get; set; } // VacationIsResettingHoursEachNewYear
        public string VacationHoursUsed { get; set; } // VacationHoursUsed
        public DateTime VacationAccrualStartDate { get; set; } // VacationAccrualStartDate

        /// <summary>
        /// A plain string, so no GUID format is checked when it is set.
        /// </summary>
        public string ExternalGUID { get; set; }

    }
}
