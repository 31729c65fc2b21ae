/*
 * Maps an item status id to a one-character display string by comparing it against eItemStatusID
 * values cast to int.
 */
using System;

namespace LanviVel.Utilities
{
    public static class ItemStatusIcon
    {
        public static string IconFromOrderStatusId(int id)
        {
            try
            {
                switch (id)
                {
                    case (int)LormeTia.Enums.eItemStatusID.HoldItem:
                        return '\u028B'.ToString();
                    case (int)LormeTia.Enums.eItemStatusID.RemoveItem:
                        return '\u01F8'.ToString();
                    case (int)LormeTia.Enums.eItemStatusID.CompItem:
                        return '\u0005'.ToString();
                    case (int)LormeTia.Enums.eItemStatusID.RecallItem:
                        return '#'.ToString();
                    case (int)LormeTia.Enums.eItemStatusID.ComboDiscountItem:
                        return '\u0646'.ToString();
                    case (int)LormeTia.Enums.eItemStatusID.TimeBasedActive:
                        return '\u0017'.ToString();
                    case (int)LormeTia.Enums.eItemStatusID.TimeBasedStopped:
                        return '\u0843'.ToString();
                    default:
                        // Any id not listed above, including zero or negative values, falls
                        // through to this default string.
                        return 'a'.ToString();

                }
            }
            catch (Exception e)
            {
                // An exception is reported to App Center Crashes, and the caller gets an empty
                // string instead of a character.
                Microsoft.AppCenter.Crashes.Crashes.TrackError(e);
                return String.Empty;
            }

        }
    }
}
