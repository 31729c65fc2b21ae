/*
 * Declares an empty public class with no fields, properties or methods.
 */
namespace LormeTia
{
    public class TaxSubreport
    {
    }
}
