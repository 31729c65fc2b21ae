/*
 * Holds one cash drop's values as plain fields that a bound view reads through properties. Each
 * setter compares the old and new value, writes the field and raises PropertyChanged with a
 * prebuilt args object for that property. Setters never touch one another. No constructor sets
 * anything, so each value starts at its field default until a caller assigns it.
 */
using System;
using System.ComponentModel;

namespace LormeTia;

/// <summary>
/// Bindable cash drop row. Each id has a matching *Text string and Amount has AmountText; neither
/// member of a pair updates the other, so whoever sets one must set both.
/// </summary>
public class CashDropInfo : INotifyPropertyChanged
	{
		/// <summary>
		/// AllowDelete is only a stored flag; nothing in this class enforces it.
		/// </summary>
		private bool _allowDelete = false;

		/// <summary>
		/// A NaN amount never equals itself, so assigning NaN again when the field already holds
		/// NaN still passes the inequality check and notifies each time.
		/// </summary>
		private double _amount = 0.0;

		/// <summary>
		/// All text fields start null, so a view bound to them shows nothing until the owner fills
		/// them in.
		/// </summary>
		private string _amountText;

		private bool _archived = false;

		private int _cashDrawerId = 0;

		private string _cashDrawerIdText;

		private int _cashDropID = 0;

		private string _dateText;

		/// <summary>
		/// DrawerReset and DrawerResetId are stored apart; setting the flag leaves the id at
		/// whatever it held, zero at first.
		/// </summary>
		private bool _drawerReset = false;

		private int _drawerResetId = 0;

		private string _drawerResetIdText;

		private string _logIDText;

		private string _managerText;

		private int _posStationId = 0;

		private string _posStationIdText;

		private string _stationDrawerText;

		/// <summary>
		/// Unset, this holds DateTime.MinValue rather than null. A view cannot tell "never stamped"
		/// from that value without its own check.
		/// </summary>
		private DateTime _timeDateStamp;

		private string _timeDateStampText;

		private int _userId = 0;

		private string _userNameText;

		public bool AllowDelete
		{
			get
			{
				return _allowDelete;
			}
			set
			{
				if (_allowDelete != value) {
					 _allowDelete = value;
					// The args passed name the property being reported. Passing another property's
					// args would refresh the wrong binding while this one goes stale.
					OnPropertyChanged(PropertyChangedEventArgsCache.AllowDelete);
				}
			}
		}

		public double Amount
		{
			get
			{
				return _amount;
			}
			set
			{
				// Exact double comparison: a value that differs only by rounding, such as 0.1+0.2
				// compared with 0.3, still counts as a change and notifies.
				if (_amount != value) {
					 // The field is written before the event, so a handler reading Amount sees the
					 // new value. AmountText keeps its old text until set separately.
					 _amount = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.Amount);
				}
			}
		}

		public string AmountText
		{
			get
			{
				return _amountText;
			}
			set
			{
				// Ordinal comparison treats null and "" as different. Switching AmountText from
				// null to empty raises an event even though both show blank.
				if (!string.Equals(_amountText, value, StringComparison.Ordinal)) {
					 _amountText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.AmountText);
				}
			}
		}

		public bool Archived
		{
			get
			{
				return _archived;
			}
			set
			{
				if (_archived != value) {
					 _archived = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.Archived);
				}
			}
		}

		public int CashDrawerId
		{
			get
			{
				return _cashDrawerId;
			}
			set
			{
				// Ints start at zero, so assigning 0 to a new object is no change and raises
				// nothing. A view that waits for the first event to appear will not get one.
				if (_cashDrawerId != value) {
					 _cashDrawerId = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CashDrawerId);
				}
			}
		}

		public string CashDrawerIdText
		{
			get
			{
				return _cashDrawerIdText;
			}
			set
			{
				if (!string.Equals(_cashDrawerIdText, value, StringComparison.Ordinal)) {
					 _cashDrawerIdText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CashDrawerIdText);
				}
			}
		}

		public int CashDropID
		{
			get
			{
				return _cashDropID;
			}
			set
			{
				// Zero is both the starting value and a legal assignment, so this id alone cannot
				// show whether the row came from stored data.
				if (_cashDropID != value) {
					 _cashDropID = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CashDropID);
				}
			}
		}

		public string DateText
		{
			get
			{
				return _dateText;
			}
			set
			{
				if (!string.Equals(_dateText, value, StringComparison.Ordinal)) {
					 _dateText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.DateText);
				}
			}
		}

		public bool DrawerReset
		{
			get
			{
				return _drawerReset;
			}
			set
			{
				if (_drawerReset != value) {
					 _drawerReset = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.DrawerReset);
				}
			}
		}

		public int DrawerResetId
		{
			get
			{
				return _drawerResetId;
			}
			set
			{
				if (_drawerResetId != value) {
					 _drawerResetId = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.DrawerResetId);
				}
			}
		}

		public string DrawerResetIdText
		{
			get
			{
				return _drawerResetIdText;
			}
			set
			{
				if (!string.Equals(_drawerResetIdText, value, StringComparison.Ordinal)) {
					 _drawerResetIdText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.DrawerResetIdText);
				}
			}
		}

		public string LogIDText
		{
			get
			{
				return _logIDText;
			}
			set
			{
				if (!string.Equals(_logIDText, value, StringComparison.Ordinal)) {
					 _logIDText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.LogIDText);
				}
			}
		}

		public string ManagerText
		{
			get
			{
				return _managerText;
			}
			set
			{
				if (!string.Equals(_managerText, value, StringComparison.Ordinal)) {
					 _managerText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.ManagerText);
				}
			}
		}

		public int PosStationId
		{
			get
			{
				return _posStationId;
			}
			set
			{
				if (_posStationId != value) {
					 // Changing PosStationId does not touch PosStationIdText or StationDrawerText;
					 // the caller must update the texts too.
					 _posStationId = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.PosStationId);
				}
			}
		}

		public string PosStationIdText
		{
			get
			{
				return _posStationIdText;
			}
			set
			{
				if (!string.Equals(_posStationIdText, value, StringComparison.Ordinal)) {
					 _posStationIdText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.PosStationIdText);
				}
			}
		}

		public string StationDrawerText
		{
			get
			{
				return _stationDrawerText;
			}
			set
			{
				if (!string.Equals(_stationDrawerText, value, StringComparison.Ordinal)) {
					 _stationDrawerText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.StationDrawerText);
				}
			}
		}

		public DateTime TimeDateStamp
		{
			get
			{
				return _timeDateStamp;
			}
			set
			{
				// Same tick-only comparison as other DateTime setters: a change of Kind alone is
				// not announced.
				if (!DateTime.Equals(_timeDateStamp, value)) {
					 // Only the raw stamp is stored here; TimeDateStampText and DateText are not
					 // rebuilt from it.
					 _timeDateStamp = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.TimeDateStamp);
				}
			}
		}

		public string TimeDateStampText
		{
			get
			{
				return _timeDateStampText;
			}
			set
			{
				if (!string.Equals(_timeDateStampText, value, StringComparison.Ordinal)) {
					 _timeDateStampText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.TimeDateStampText);
				}
			}
		}

		public int UserId
		{
			get
			{
				return _userId;
			}
			set
			{
				if (_userId != value) {
					 // UserNameText is kept separately and is not looked up from this id.
					 _userId = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.UserId);
				}
			}
		}

		public string UserNameText
		{
			get
			{
				return _userNameText;
			}
			set
			{
				if (!string.Equals(_userNameText, value, StringComparison.Ordinal)) {
					 _userNameText = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.UserNameText);
				}
			}
		}

		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Every setter calls this after the field is written, so handlers always read the new
		/// value.
		/// </summary>
		protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
		{
			
			// Handlers run on the setter's own thread during the set call. A handler that throws
			// escapes through the setter after the field already holds the new value.
			if (PropertyChanged != null) {
				PropertyChanged(this, eventArgs);
			}
		}
	}
