/*
 * Holds one caller ID log entry as a bindable object. Each public setter compares the new value
 * with its backing field. Only when they differ does it store the value and raise PropertyChanged,
 * passing an args object from PropertyChangedEventArgsCache. String properties compare ordinally,
 * and int and bool properties use !=. Assigning the same value again raises nothing, so bound
 * views are not refreshed for no-op writes.
 */
using System;
using System.ComponentModel;

namespace LormeTia;

public class CallerIDLogInfo : INotifyPropertyChanged
	{
		/// <summary>
		/// The date and time is kept as a string rather than a DateTime, so its setter compares it
		/// as text like the other string properties.
		/// </summary>
		private string _callerIDDateTime;

		private int _callerIDLine = 0;

		private int _callerIDLogID = 0;

		private string _callerIdName;

		private string _callerIdPhone;

		private string _callerIDString;

		private int _customerId = 0;

		private bool _isEnabled;

		private bool _isSelected = false;

		public string CallerIDDateTime
		{
			get
			{
				return _callerIDDateTime;
			}
			set
			{
				// Ordinal comparison means a change of letter case alone ("abc" to "ABC") raises
				// the event. Null to null raises nothing, while null to "" counts as a change.
				if (!string.Equals(_callerIDDateTime, value, StringComparison.Ordinal)) {
					 _callerIDDateTime = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CallerIDDateTime);
				}
			}
		}

		public int CallerIDLine
		{
			get
			{
				return _callerIDLine;
			}
			set
			{
				if (_callerIDLine != value) {
					 _callerIDLine = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CallerIDLine);
				}
			}
		}

		public int CallerIDLogID
		{
			get
			{
				return _callerIDLogID;
			}
			set
			{
				if (_callerIDLogID != value) {
					 _callerIDLogID = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CallerIDLogID);
				}
			}
		}

		public string CallerIdName
		{
			get
			{
				return _callerIdName;
			}
			set
			{
				if (!string.Equals(_callerIdName, value, StringComparison.Ordinal)) {
					 _callerIdName = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CallerIdName);
				}
			}
		}

		public string CallerIdPhone
		{
			get
			{
				return _callerIdPhone;
			}
			set
			{
				if (!string.Equals(_callerIdPhone, value, StringComparison.Ordinal)) {
					 _callerIdPhone = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CallerIdPhone);
				}
			}
		}

		public string CallerIDString
		{
			get
			{
				return _callerIDString;
			}
			set
			{
				if (!string.Equals(_callerIDString, value, StringComparison.Ordinal)) {
					 _callerIDString = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CallerIDString);
				}
			}
		}

		public int CustomerId
		{
			get
			{
				return _customerId;
			}
			set
			{
				if (_customerId != value) {
					 _customerId = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CustomerId);
				}
			}
		}

		public bool IsEnabled
		{
			get
			{
				return _isEnabled;
			}
			set
			{
				if (_isEnabled != value) {
					 _isEnabled = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.IsEnabled);
				}
			}
		}

		public bool IsSelected
		{
			get
			{
				return _isSelected;
			}
			set
			{
				if (_isSelected != value) {
					 _isSelected = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.IsSelected);
				}
			}
		}

		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Raises PropertyChanged only when at least one handler is attached; with none the call
		/// does nothing. The caller supplies the args, which the setters take from the cache
		/// instead of creating new ones.
		/// </summary>
		protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
		{
			
			if (PropertyChanged != null) {
				PropertyChanged(this, eventArgs);
			}
		}
	}
