/*
 * Couples one flag with one number as a plain mutable pair, with no change notification.
 */
namespace LormeTia;

public class BooleanDoubleValuePair
{
    public bool BooleanValue { get; set; }
    public double DoubleValue { get; set; }
}
