/*
 * Groups per-employee banking figures (AmountOwed, TotalAmount, a permission id and name,
 * driver-related flags) with a nested LiabilityReportInfo and a User. The constructor creates only
 * the LiabilityReport, so User stays null until a caller assigns it.
 */
using System;
using System.ComponentModel;
using Xamarin.Forms;

namespace LormeTia
{
    public class EmployeeBankingInfo : INotifyPropertyChanged
    {
        /// <summary>
        /// A failure while constructing LiabilityReportInfo is logged through the error log and
        /// swallowed, leaving LiabilityReport null on the returned object.
        /// </summary>
        public EmployeeBankingInfo()
        {
            try
            {
                LiabilityReport = new LiabilityReportInfo();

            }
            catch (Exception ex)
            {
                SettingsHelpers.ErrorLog.WriteErrorLog(ex);
            }
        }

        #region Data Members

        public double AmountOwed
        {
            get;
            set;
        }

        public bool DeliveryFieldsVisible
        {
            get;
            set;
        }

        public string EmployeeTypeText
        {
            get;
            set;
        }

        public string IconPathData
        {
            get;
            set;
        }

        /// <summary>
        /// IsDriver and DeliveryFieldsVisible are independent flags; nothing here derives one from
        /// the other.
        /// </summary>
        public bool IsDriver
        {
            get;
            set;
        }

        public string LastName
        {
            get;
            set;
        }

        public LiabilityReportInfo LiabilityReport
        {
            get;
            set;
        }

        public string MaximumDepositAmountText
        {
            get;
            set;
        }

        public int PermissionId
        {
            get;
            set;
        }

        public string PermissionName
        {
            get;
            set;
        }

        public double TotalAmount
        {
            get;
            set;
        }

        public User User
        {
            get;
            set;
        }

        public string UserGuid
        {
            get;
            set;
        }
        #endregion

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
