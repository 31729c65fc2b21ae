/*
 * Plain settings holder for a caller ID modem with no logic. It holds switches, a network port, an
 * initialization string, a serial port, and four string/length pairs for name, number, date and
 * time.
 */
namespace LormeTia;

public class CallerIDLogInfoModemSettings
	{
		public bool IsEnabled { get; set; }

		public bool BroadcastEnabled { get; set; }

		public bool ShowCallerIDPopup { get; set; }

		public bool SaveCalls { get; set; }

		public int NetworkPort { get; set; }

		public string ModemInitialization { get; set; }

		public bool DebugMode { get; set; }

		public string NameString { get; set; }

		public int NameStringLength { get; set; }

		public string NumberString { get; set; }

		public int NumberStringLength { get; set; }

		public string DateString { get; set; }

		public int DateStringLength { get; set; }

		public string TimeString { get; set; }

		public int TimeStringLength { get; set; }

		public int CommPort { get; set; }
	}
