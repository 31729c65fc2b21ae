/*
 * Declares an empty class whose only member is a parameterless constructor.
 */
namespace LormeTia
{
    public class DigitalPersonaFingerprintInfo
    {
        public DigitalPersonaFingerprintInfo()
        {
        }
    }
}
