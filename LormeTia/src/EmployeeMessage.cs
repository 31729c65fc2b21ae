/*
 * Holds the fields of one employee message and raises PropertyChanged whenever a setter stores a
 * value different from the one held. Every setter follows the same steps: it compares with the
 * backing field, returns early on equality, stores the value, then raises the event through
 * OnPropertyChanged. MessageRead is the only linked property, because changing it also sets
 * IconPathData to one of two path constants, so the icon follows the read flag.
 */
using System.ComponentModel;

namespace LormeTia
{
    public class EmployeeMessage : INotifyPropertyChanged
    {
        /// <summary>
        /// Used only by the MessageRead setter, which assigns it to IconPathData when the flag
        /// changes to false.
        /// </summary>
        private const string XamlPathMessageClosedIcon = "F1 M 22.2733,13.6795L 16.993,18.6893L 11.8087,13.7758L 1.8721,23.94L 32.162,23.94L 22.2733,13.6795 Z M 2.40015,0L 16.993,13.9203L 31.5859,0L 2.40015,0 Z M 24.1455,11.8972L 34.0341,22.1577L 34.0341,2.55191L 24.1455,11.8972 Z M 0,22.1577L 9.93661,11.9453L 0,2.55191L 0,22.1577 Z ";
        /// <summary>
        /// The counterpart that is assigned to IconPathData when MessageRead changes to true.
        /// </summary>
        private const string XamlPathMessageOpenIcon = "F1 M 15.144,22.4067L 4.37467,13.7427L 4.376,13.7427L 4.152,13.5627L 4.152,12.6866C 4.152,11.9907 4.716,11.4266 5.412,11.4266L 24.852,11.4266C 25.548,11.4266 26.112,11.9907 26.112,12.6866L 26.112,13.5627L 25.8893,13.7427M 30.168,12.2307C 30.144,11.9186 29.988,11.6187 29.724,11.4026L 15.912,0.278687C 15.684,0.0933228 15.408,0 15.1333,0C 14.8587,0 14.5867,0.0933228 14.364,0.278687L 0.54,11.4026C 0.264,11.6187 0.12,11.9307 0.084,12.2427C 0.036,12.4227 0,12.6027 0,12.7947L 0,13.7427L 0,25.5267C 0,25.7307 0.048,25.9227 0.096,26.1147L 6.18,21.5547C 6.552,21.2787 7.092,21.3506 7.368,21.7347C 7.644,22.1067 7.572,22.6467 7.2,22.9227L 1.248,27.3747C 1.476,27.4706 1.74,27.5306 2.004,27.5306L 28.26,27.5306C 28.524,27.5306 28.788,27.4706 29.016,27.3747L 23.0627,22.9227C 22.692,22.6467 22.62,22.1067 22.8947,21.7347C 23.184,21.3627 23.712,21.2787 24.084,21.5547L 30.168,26.1147C 30.216,25.9227 30.264,25.7307 30.264,25.5267L 30.264,13.7427L 30.264,12.7947C 30.264,12.6027 30.228,12.4106 30.168,12.2307 Z ";

        /// <summary>
        /// Stays null until MessageRead first changes or a caller sets IconPathData directly. A new
        /// object whose MessageRead is only ever set to false keeps a null icon, because false
        /// equals the default and that setter returns early.
        /// </summary>
        private string _iconPathData;
        public string IconPathData
        {
            get => _iconPathData;
            set
            {
                // Ordinal comparison is case-sensitive and culture-independent and treats two
                // nulls as equal, so assigning null or an identical string again raises no event.
                // The same rule holds for every string property in this class.
                if (string.Equals(_iconPathData, value, System.StringComparison.Ordinal))
                    return;
                _iconPathData = value;
                OnPropertyChanged(nameof(IconPathData));
            }
        }

        private int _messageId;
        public int MessageID
        {
            get => _messageId;
            set
            {
                // Int properties start at 0, so assigning 0 to a new object raises nothing.
                if (_messageId == value)
                    return;
                _messageId = value;
                OnPropertyChanged(nameof(MessageID));
            }
        }

        private string _messageSubject;
        public string MessageSubject
        {
            get => _messageSubject;
            set
            {
                if (string.Equals(_messageSubject, value, System.StringComparison.Ordinal))
                    return;
                _messageSubject = value;
                OnPropertyChanged(nameof(MessageSubject));
            }
        }

        private string _messageText;
        public string MessageText
        {
            get => _messageText;
            set
            {
                if (string.Equals(_messageText, value, System.StringComparison.Ordinal))
                    return;
                _messageText = value;
                OnPropertyChanged(nameof(MessageText));
            }
        }

        private string _messageTextDescription;
        public string MessageTextDescription
        {
            get => _messageTextDescription;
            set
            {
                if (string.Equals(_messageTextDescription, value, System.StringComparison.Ordinal))
                    return;
                _messageTextDescription = value;
                OnPropertyChanged(nameof(MessageTextDescription));
            }
        }

        private int _recipientId;
        public int RecipientID
        {
            get => _recipientId;
            set
            {
                if (_recipientId == value)
                    return;
                _recipientId = value;
                OnPropertyChanged(nameof(RecipientID));
            }
        }

        private int _senderId;
        public int SenderID
        {
            get => _senderId;
            set
            {
                if (_senderId == value)
                    return;
                _senderId = value;
                OnPropertyChanged(nameof(SenderID));
            }
        }

        private string _senderName;
        public string SenderName
        {
            get => _senderName;
            set
            {
                if (string.Equals(_senderName, value, System.StringComparison.Ordinal))
                    return;
                _senderName = value;
                OnPropertyChanged(nameof(SenderName));
            }
        }

        private System.DateTime _timeDateStamp;
        public System.DateTime TimeDateStamp
        {
            get => _timeDateStamp;
            set
            {
                // DateTime.Equals compares ticks and ignores Kind. Assigning the same instant with
                // a different Kind is therefore dropped: no event fires and the stored Kind is
                // kept.
                if (System.DateTime.Equals(_timeDateStamp, value))
                    return;
                _timeDateStamp = value;
                OnPropertyChanged(nameof(TimeDateStamp));
            }
        }

        private string _timeDateStampText;
        public string TimeDateStampText
        {
            get => _timeDateStampText;
            set
            {
                if (string.Equals(_timeDateStampText, value, System.StringComparison.Ordinal))
                    return;
                _timeDateStampText = value;
                OnPropertyChanged(nameof(TimeDateStampText));
            }
        }

        private string _timeDateStampTextNoBreak;
        public string TimeDateStampTextNoBreak
        {
            get => _timeDateStampTextNoBreak;
            set
            {
                if (string.Equals(_timeDateStampTextNoBreak, value, System.StringComparison.Ordinal))
                    return;
                _timeDateStampTextNoBreak = value;
                OnPropertyChanged(nameof(TimeDateStampTextNoBreak));
            }
        }

        private bool _messageRead;

        public bool MessageRead
        {
            get => _messageRead;
            set
            {
                // Without this check, a repeated set would raise MessageRead again, although the
                // IconPathData check would still suppress a second icon event.
                if (_messageRead == value)
                    return;
                _messageRead = value;
                // MessageRead is announced before the icon changes, so a handler for this event
                // still reads the previous IconPathData. The icon's own event follows from the
                // next line.
                OnPropertyChanged(nameof(MessageRead));
                // This goes through the IconPathData setter rather than the field, so the icon
                // raises its own event. Setting IconPathData directly elsewhere can leave it out
                // of step with MessageRead until the flag next changes.
                IconPathData = value == false ? XamlPathMessageClosedIcon : XamlPathMessageOpenIcon;
            }
        }

        /// <summary>
        /// Virtual, so a derived class can add behaviour around every notification. ?.Invoke does
        /// nothing when no handler is attached.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
