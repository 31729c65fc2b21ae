/*
 * Pairs a tax-exemption description with its integer value.
 */
using System; 
using PropertyChanged; 
using SettingsHelpers;
namespace LormeTia
{
    public class TaxExempt
    {
        public String TaxExemptDescription { get; set; }
        public Int32 TaxExemptIntValue { get; set; }
    }
}
