/*
 * Holds one sales-receipt log record for data binding. Each setter returns early when the new
 * value equals the current one; otherwise it stores the value and raises PropertyChanged, so
 * listeners hear only real changes. Strings are compared ordinally.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Runtime.CompilerServices;

namespace LormeTia
{
	public class QuickBooksSalesReceipt : INotifyPropertyChanged
	{
		#region Variables
		private int _id;
		private int _SalesReceiptId;
		private string _Log;
		private DateTime _TimeStamp;
		private Guid _RowGuid;
		private bool? _IsSynced;
		private string _StoreId;
		#endregion

		#region Accessors
		[Key]
		public int Id { get => _id; set { if (_id == value) return; _id = value; OnPropertyChanged(); } }
		public int SalesReceiptId { get => _SalesReceiptId; set { if (_SalesReceiptId == value) return; _SalesReceiptId = value; OnPropertyChanged(); } }
		/// <summary>
		/// Ordinal comparison is case-sensitive, so "abc" to "ABC" fires the event, while null to
		/// null returns early.
		/// </summary>
		public string Log { get => _Log; set { if (string.Equals(_Log, value, StringComparison.Ordinal)) return; _Log = value; OnPropertyChanged(); } }
		public DateTime TimeStamp { get => _TimeStamp; set { if (DateTime.Equals(_TimeStamp, value)) return; _TimeStamp = value; OnPropertyChanged(); } }
		public Guid RowGuid { get => _RowGuid; set { if (_RowGuid == value) return; _RowGuid = value; OnPropertyChanged(); } }
		/// <summary>
		/// A null nullable's Equals(null) is true, so null to null raises nothing, but null to
		/// false does.
		/// </summary>
		public bool? IsSynced { get => _IsSynced; set { if (_IsSynced.Equals(value)) return; _IsSynced = value; OnPropertyChanged(); } }
		public string StoreId { get => _StoreId; set { if (string.Equals(_StoreId, value, StringComparison.Ordinal)) return; _StoreId = value; OnPropertyChanged(); } }
		#endregion
		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// CallerMemberName fills in the calling setter's name, so setting Log raises with "Log".
		/// </summary>
		protected void OnPropertyChanged([CallerMemberName] string propertyName = null)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
		}
	}
}
