/*
 * Plain record linking a driver id, two integer codes and a timestamp to JSON text.
 */
using System;
using System.ComponentModel.DataAnnotations;
namespace LormeTia
{
	public class DeliveryAppTransfer
	{
		[Key]
		public int Id
		{
			get;
			set;
		}

		public int StatusCode
		{
			get;
			set;
		}

		public int Code
		{
			get;
			set;
		}

		public int Driverid
		{
			get;
			set;
		}

		public DateTime TimeStamp
		{
			get;
			set;
		}

		/// <summary>
		/// Starts as an empty string, so a new record never holds a null payload.
		/// </summary>
		public string Json
		{
			get;
			set;
		} = "";
	}
}
