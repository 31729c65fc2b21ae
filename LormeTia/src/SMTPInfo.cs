/*
 * Holds the settings for sending mail through an SMTP server: host, port, SSL flag, login
 * credentials, and the sender address with its display name.
 */
using System;
using System.ComponentModel;
using PropertyChanged;
using System.ComponentModel.DataAnnotations;
using SettingsHelpers;

namespace LormeTia
{
    public class SMTPInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public Boolean EnableSSL { get; set; }
        public String Password { get; set; }
        /// <summary>
        /// Port is a String, not a number, so any consumer must parse it.
        /// </summary>
        public String Port { get; set; }
        public String Server { get; set; }
        public String SMTPFromAddress { get; set; }
        public String SMTPFromAddressName { get; set; }
        public String UserName { get; set; }
    }
}
