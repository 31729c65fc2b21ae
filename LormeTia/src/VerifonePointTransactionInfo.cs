using SettingsHelpers;
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Cryptography;
using System.Timers;
using System.Windows;
using System.Xml.Serialization;
namespace LormeTia
{
	public class VerifonePointTransactionInfo : INotifyPropertyChanged
	{
		private double _zenraRexTransactionAmount;
		private bool _isCredit;
		private bool _isLoyalty;
		private VerifonePointFunctionType _functionType;
		private VerifonePointPaymentType _paymentType;
		private VerifonePointCommand _command;
		private double _amount;
		private int _barTabId;
		private int _orderId;
		private bool _manualEntry;
		private string _deviceIP;
		private int _devicePort;
		private string _result;
		private string _troutd;
		private string _reference;
		private string _signatureData;
		private int _cTroutD;
		private int _zenraRexCreditCardTransactionId;
		private bool _addTipEnabled;
		private bool _refundEnabled;
		private bool _closeTabEnabled;
		private bool _voidEnabled;
		private bool _deleteTabEnabled;
		private bool _resetTipEnabled;
		private bool _printEnabled;
		private string _xmlRequest;
		private string _xmlResponse;
		private string _displayText;
		public double ZenraRexTransactionAmount
		{
			get
			{
				return _zenraRexTransactionAmount;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_zenraRexTransactionAmount != value)
				{
					_zenraRexTransactionAmount = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.ZenraRexTransactionAmount);
				}
			}
		}

		public bool IsCredit
		{
			get
			{
				return _isCredit;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_isCredit != value)
				{
					_isCredit = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.IsCredit);
				}
			}
		}

		public bool IsLoyalty
		{
			get
			{
				return _isLoyalty;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_isLoyalty != value)
				{
					_isLoyalty = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.IsLoyalty);
				}
			}
		}

		public VerifonePointFunctionType FunctionType
		{
			get
			{
				return _functionType;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_functionType != value)
				{
					_functionType = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.FunctionType);
				}
			}
		}

		public VerifonePointPaymentType PaymentType
		{
			get
			{
				return _paymentType;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_paymentType != value)
				{
					_paymentType = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.PaymentType);
				}
			}
		}

		public VerifonePointCommand Command
		{
			get
			{
				return _command;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_command != value)
				{
					_command = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.Command);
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
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_amount != value)
				{
					_amount = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.Amount);
				}
			}
		}

		public int BarTabId
		{
			get
			{
				return _barTabId;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_barTabId != value)
				{
					_barTabId = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.BarTabId);
				}
			}
		}

		public int OrderId
		{
			get
			{
				return _orderId;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_orderId != value)
				{
					_orderId = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.OrderId);
				}
			}
		}

		public bool ManualEntry
		{
			get
			{
				return _manualEntry;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_manualEntry != value)
				{
					_manualEntry = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.ManualEntry);
				}
			}
		}

		public string DeviceIP
		{
			get
			{
				return _deviceIP;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (!string.Equals(_deviceIP, value, StringComparison.Ordinal))
				{
					_deviceIP = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.DeviceIP);
				}
			}
		}

		public int DevicePort
		{
			get
			{
				return _devicePort;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_devicePort != value)
				{
					_devicePort = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.DevicePort);
				}
			}
		}

		public string RESULT
		{
			get
			{
				return _result;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (!string.Equals(_result, value, StringComparison.Ordinal))
				{
					_result = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.RESULT);
				}
			}
		}

		public string TROUTD
		{
			get
			{
				return _troutd;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (!string.Equals(_troutd, value, StringComparison.Ordinal))
				{
					_troutd = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.TROUTD);
				}
			}
		}

		public string REFERENCE
		{
			get
			{
				return _reference;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (!string.Equals(_reference, value, StringComparison.Ordinal))
				{
					_reference = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.REFERENCE);
				}
			}
		}

		public string SIGNATUREDATA
		{
			get
			{
				return _signatureData;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (!string.Equals(_signatureData, value, StringComparison.Ordinal))
				{
					_signatureData = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.SIGNATUREDATA);
				}
			}
		}

		public int CTroutD
		{
			get
			{
				return _cTroutD;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_cTroutD != value)
				{
					_cTroutD = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.CTroutD);
				}
			}
		}

		public int ZenraRexCreditCardTransactionId
		{
			get
			{
				return _zenraRexCreditCardTransactionId;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_zenraRexCreditCardTransactionId != value)
				{
					_zenraRexCreditCardTransactionId = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.ZenraRexCreditCardTransactionId);
				}
			}
		}

		public bool AddTipEnabled
		{
			get
			{
				return _addTipEnabled;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_addTipEnabled != value)
				{
					_addTipEnabled = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.AddTipEnabled);
				}
			}
		}

		public bool RefundEnabled
		{
			get
			{
				return _refundEnabled;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_refundEnabled != value)
				{
					_refundEnabled = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.RefundEnabled);
				}
			}
		}

		public bool CloseTabEnabled
		{
			get
			{
				return _closeTabEnabled;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_closeTabEnabled != value)
				{
					_closeTabEnabled = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.CloseTabEnabled);
				}
			}
		}

		public bool VoidEnabled
		{
			get
			{
				return _voidEnabled;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_voidEnabled != value)
				{
					_voidEnabled = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.VoidEnabled);
				}
			}
		}

		public bool DeleteTabEnabled
		{
			get
			{
				return _deleteTabEnabled;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_deleteTabEnabled != value)
				{
					_deleteTabEnabled = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.DeleteTabEnabled);
				}
			}
		}

		public bool ResetTipEnabled
		{
			get
			{
				return _resetTipEnabled;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_resetTipEnabled != value)
				{
					_resetTipEnabled = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.ResetTipEnabled);
				}
			}
		}

		public bool PrintEnabled
		{
			get
			{
				return _printEnabled;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (_printEnabled != value)
				{
					_printEnabled = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.PrintEnabled);
				}
			}
		}

		public string XMLRequest
		{
			get
			{
				return _xmlRequest;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (!string.Equals(_xmlRequest, value, StringComparison.Ordinal))
				{
					_xmlRequest = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.XMLRequest);
				}
			}
		}

		public string XMLResponse
		{
			get
			{
				return _xmlResponse;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (!string.Equals(_xmlResponse, value, StringComparison.Ordinal))
				{
					_xmlResponse = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.XMLResponse);
				}
			}
		}

		public string DisplayText
		{
			get
			{
				return _displayText;
			}
			set
			{
				VerifonePointTransactionInfo verifonePointTransactionInfo = this;
				if (!string.Equals(_displayText, value, StringComparison.Ordinal))
				{
					_displayText = value;
					verifonePointTransactionInfo.OnPropertyChanged(PropertyChangedEventArgsCache.DisplayText);
				}
			}
		}

		public event PropertyChangedEventHandler PropertyChanged;

		public VerifonePointTransactionInfo()
		{
			try
			{
				DisplayText = "";
			}
			catch (Exception e)
			{
				ErrorLog.WriteErrorLog(e);
			}
		}

		[GeneratedCode("PropertyChanged.Fody", "4.1.0.0")]
		[DebuggerNonUserCode]
		protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
		{
			this.PropertyChanged?.Invoke(this, eventArgs);
		}
	}
}
