using CommunityToolkit.Mvvm.ComponentModel;
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Cryptography;
namespace LormeTia
{
	public class YesNoBoolean : INotifyPropertyChanged
	{
		private string _text;
		private bool _value = false;
		public string Text
		{
			get
			{
				return _text;
			}
			set
			{
				YesNoBoolean yesNoBoolean = this;
				if (!string.Equals(_text, value, StringComparison.Ordinal))
				{
					_text = value;
					yesNoBoolean.OnPropertyChanged(PropertyChangedEventArgsCache.Text);
				}
			}
		}

		public bool Value
		{
			get
			{
				return _value;
			}
			set
			{
				YesNoBoolean yesNoBoolean = this;
				if (_value != value)
				{
					_value = value;
					yesNoBoolean.OnPropertyChanged(PropertyChangedEventArgsCache.Value);
				}
			}
		}

		public event PropertyChangedEventHandler PropertyChanged;

		[GeneratedCode("PropertyChanged.Fody", "4.1.0.0")]
		[DebuggerNonUserCode]
		protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
		{
			this.PropertyChanged?.Invoke(this, eventArgs);
		}
	}
}
