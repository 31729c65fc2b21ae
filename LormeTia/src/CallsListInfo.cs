/*
 * Holds one row of a calls list for binding. Each setter stores a new value and raises
 * PropertyChanged with cached args only when the value differs from the current one, so repeated
 * assignment is silent. Raw values (DateTime, Line) sit beside separate display strings
 * (TimeDisplay, LineDisplay). Setting DateTime or Line does not change their display text, so code
 * that fills a row must set both.
 */
using System;
using System.ComponentModel;

namespace LormeTia;

public class CallsListInfo : INotifyPropertyChanged
	{
		private int _logId = 0;

		private string _phoneNumber;

		private int _customerId = 0;

		/// <summary>
		/// Defaults to DateTime.MinValue, so assigning MinValue to a fresh row raises no event.
		/// </summary>
		private DateTime _dateTime;

		private string _customerName;

		private string _address;

		private string _timeDisplay;

		private int _line = 0;

		private string _lineDisplay;

		public int LogId
		{
			get
			{
				return _logId;
			}
			set
			{
				if (_logId != value) {
					 _logId = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.LogId);
				}
			}
		}

		public string PhoneNumber
		{
			get
			{
				return _phoneNumber;
			}
			set
			{
				if (!string.Equals(_phoneNumber, value, StringComparison.Ordinal)) {
					 _phoneNumber = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.PhoneNumber);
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

		public DateTime DateTime
		{
			get
			{
				return _dateTime;
			}
			set
			{
				// DateTime.Equals compares ticks only, so two values at the same instant but with
				// a different Kind count as equal and raise no event.
				if (!System.DateTime.Equals(_dateTime, value)) {
					 _dateTime = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.DateTime);
				}
			}
		}

		public string CustomerName
		{
			get
			{
				return _customerName;
			}
			set
			{
				if (!string.Equals(_customerName, value, StringComparison.Ordinal)) {
					 _customerName = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.CustomerName);
				}
			}
		}

		public string Address
		{
			get
			{
				return _address;
			}
			set
			{
				if (!string.Equals(_address, value, StringComparison.Ordinal)) {
					 _address = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.Address);
				}
			}
		}

		public string TimeDisplay
		{
			get
			{
				return _timeDisplay;
			}
			set
			{
				if (!string.Equals(_timeDisplay, value, StringComparison.Ordinal)) {
					 _timeDisplay = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.TimeDisplay);
				}
			}
		}

		public int Line
		{
			get
			{
				return _line;
			}
			set
			{
				if (_line != value) {
					 _line = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.Line);
				}
			}
		}

		public string LineDisplay
		{
			get
			{
				return _lineDisplay;
			}
			set
			{
				if (!string.Equals(_lineDisplay, value, StringComparison.Ordinal)) {
					 _lineDisplay = value;
					OnPropertyChanged(PropertyChangedEventArgsCache.LineDisplay);
				}
			}
		}

		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Notifies handlers only when any are attached; the event args come from the setter that
		/// calls it.
		/// </summary>
		protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
		{
			
			if (PropertyChanged != null) {
				PropertyChanged(this, eventArgs);
			}
		}
	}
