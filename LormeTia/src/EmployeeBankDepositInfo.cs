/*
 * Describes one employee deposit record, pairing raw values such as Amount, TimeDateStamp,
 * Archived, DrawerReset and EndShift with string counterparts (AmountText, TimeDateStampText,
 * ArchivedText, DrawerResetText) that are set separately; nothing here keeps a value and its text
 * in step. The constructor's only work is creating an empty User for UserInfo, and every other
 * property starts at its type's default.
 */
using System;
using System.ComponentModel;
using Xamarin.Forms;

namespace LormeTia
{
    public class EmployeeBankDepositInfo : INotifyPropertyChanged
    {
        /// <summary>
        /// If constructing the User throws, the exception is written to the error log and
        /// swallowed, so the object is still returned with UserInfo left null; callers cannot
        /// assume UserInfo is set.
        /// </summary>
        public EmployeeBankDepositInfo()
        {
            try
            {
                UserInfo = new User();

            }
            catch (Exception ex)
            {
                SettingsHelpers.ErrorLog.WriteErrorLog(ex);
            }
        }

        #region Data Members

        public double Amount
        {
            get;
            set;
        }

        public string AmountText
        {
            get;
            set;
        }

        public bool Archived
        {
            get;
            set;
        }

        public string ArchivedText
        {
            get;
            set;
        }

        public int CashDrawerId
        {
            get;
            set;
        }

        public string DateTimeText
        {
            get;
            set;
        }

        /// <summary>
        /// Kept as a string rather than a Guid, so no format is enforced on assignment.
        /// </summary>
        public string DepositGuid
        {
            get;
            set;
        }

        public string DepositTypeText
        {
            get;
            set;
        }

        public bool DrawerReset
        {
            get;
            set;
        }

        public string DrawerResetText
        {
            get;
            set;
        }

        public string DrawerText
        {
            get;
            set;
        }

        public bool EndShift
        {
            get;
            set;
        }

        public string EndShiftRunText
        {
            get;
            set;
        }

        public string IconPathData
        {
            get;
            set;
        }

        public bool IsDriverDeposit
        {
            get;
            set;
        }

        public string LogIDText
        {
            get;
            set;
        }

        public int PosStationId
        {
            get;
            set;
        }

        public int ServerDepositId
        {
            get;
            set;
        }

        public string StationText
        {
            get;
            set;
        }

        public DateTime TimeDateStamp
        {
            get;
            set;
        }

        public string TimeDateStampText
        {
            get;
            set;
        }

        /// <summary>
        /// UserId is a separate integer from UserInfo, and neither is filled from the other here.
        /// </summary>
        public int UserId
        {
            get;
            set;
        }

        public User UserInfo
        {
            get;
            set;
        }

        public string UserNameText
        {
            get;
            set;
        }

        public bool Void
        {
            get;
            set;
        }
        #endregion

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
