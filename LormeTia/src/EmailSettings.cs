/*
 * Holds SMTP mail-sending configuration as plain auto-properties: server, port, SSL flag, login
 * credentials, sender address and display name, and an enable flag.
 */
using System.ComponentModel;
using Xamarin.Forms;

namespace LormeTia
{
    public class EmailSettings : INotifyPropertyChanged
    {
        #region Data Members

        public bool EnableSsl
        {
            get;
            set;
        }

        public string FromAddress
        {
            get;
            set;
        }

        public string FromAddressName
        {
            get;
            set;
        }

        public bool IsEnabled
        {
            get;
            set;
        }

        public string Password
        {
            get;
            set;
        }

        /// <summary>
        /// Any int is accepted, including zero or negative values, since no member validates or
        /// defaults the port.
        /// </summary>
        public int SmtpPort
        {
            get;
            set;
        }

        public string SmtpServer
        {
            get;
            set;
        }

        public string UserName
        {
            get;
            set;
        }

        #endregion

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
