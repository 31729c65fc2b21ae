/*
 * Customer record without change notification. The constructor gives each instance a fresh RowGuid
 * and sets IsSynced to false.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
	public class QuickServeCustomer
	{
		public QuickServeCustomer() {
			this.RowGuid = Guid.NewGuid();
			this.IsSynced = false;
		}
		[Key]
		public int QSCustomerId { get; set; }
		[StringLength(80)]
		public string CustomerName { get; set; }
		public int? TicketId { get; set; }
		public Guid RowGuid { get; set; }
		public bool? IsSynced { get; set; }
		/// <summary>
		/// NotMapped keeps StoreId out of the table row.
		/// </summary>
		[NotMapped]
		public string StoreId { get; set; }
	}
}
