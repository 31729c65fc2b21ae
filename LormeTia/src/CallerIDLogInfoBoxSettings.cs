/*
 * Plain settings holder for a caller ID box: an on/off switch, the interface choice, local device,
 * network and popup/save flags, and serial line parameters stored as ints, with no logic or change
 * events.
 */
namespace LormeTia;

public class CallerIDLogInfoBoxSettings
	{
		public bool IsEnabled { get; set; }

		public Enums.eCallerIDBoxInterface CallerIDInterface { get; set; }

		public bool LocalDevice { get; set; }

		public bool BroadcastEnabled { get; set; }

		public int NetworkPort { get; set; }

		public bool ShowCallerIDPopup { get; set; }

		public bool SaveCalls { get; set; }

		public int CommPort { get; set; }

		public int Baud { get; set; }

		public int Parity { get; set; }

		public int DataBits { get; set; }

		public int StopBits { get; set; }

		public int FlowControl { get; set; }
	}
