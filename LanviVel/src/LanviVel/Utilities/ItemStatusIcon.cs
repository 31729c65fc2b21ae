using System;

namespace LanviVel.Utilities
{
    public static class ItemStatusIcon
    {
        /// <summary>
        /// Maps an order item status id to a single glyph string for an icon font; ids outside 1 to
        /// 7 fall back to 'a'.
        /// </summary>
        public static string IconFromOrderStatusId(int id)
        {
            try
            {
                switch (id)
                {
                    case 2:
                        return '\u028B'.ToString();
                    case 3:
                        return '\u01F8'.ToString();
                    case 4:
                        return '\u0005'.ToString();
                    case 1:
                        return '#'.ToString();
                    case 5:
                        return '\u0646'.ToString();
                    case 6:
                        return '\u0017'.ToString();
                    case 7:
                        return '\u0843'.ToString();
                    default:
                        return 'a'.ToString();

                }
            }
            catch (Exception e)
            {
                Microsoft.AppCenter.Crashes.Crashes.TrackError(e);
                // Unreachable in practice, since the switch cannot throw, but an empty string is
                // what callers would get.
                return String.Empty;
            }

        }
    }
}
