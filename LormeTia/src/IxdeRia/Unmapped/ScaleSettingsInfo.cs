/*
 * Settings for a scale read over a serial port: whether it is enabled, the port settings, a weight
 * multiplier, the command to send and the response length expected for a reading, and a unit
 * label. All of these default to disabled, empty, zero or a multiplier of 1.00.
 */
using LormeTia.Unmapped;

namespace IxdeRia.Unmapped
{
    public class ScaleSettingsInfo
    {
        #region references 

        #endregion

        #region selected values

        #endregion

        #region properties

        public bool Enabled { get; set; } = false;
        public SerialPortSettings SerialPortSettings { get; set; } = new SerialPortSettings();
        public double WeightMultiplier { get; set; } = 1.00;
        public string ReadWeightCommand { get; set; } = string.Empty;
        public int WeightResponseLength { get; set; } = 0;
        public string UnitMeasure { get; set; } = string.Empty;

        #endregion
    }
}
