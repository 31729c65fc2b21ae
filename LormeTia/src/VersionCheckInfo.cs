/*
 * Plain record of one station's version report: business name, serial number, email, station id,
 * version and IP address as strings, plus a timestamp and a verified flag.
 */
using System;
namespace LormeTia
{
	public class VersionCheckInfo
	{
		public int Id
		{
			get;
			set;
		}

		public string BusinessName
		{
			get;
			set;
		}

		public string SerialNumber
		{
			get;
			set;
		}

		public string Email
		{
			get;
			set;
		}

		public string StationId
		{
			get;
			set;
		}

		public string Version
		{
			get;
			set;
		}

		public string IpAddress
		{
			get;
			set;
		}

		public DateTime TimeStamp
		{
			get;
			set;
		}

		public bool Verified
		{
			get;
			set;
		}
	}
}
