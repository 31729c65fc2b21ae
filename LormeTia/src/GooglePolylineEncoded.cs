/*
 * Wraps encoded polyline strings and decodes them on demand. decodedPoints runs decodePolyline
 * over encodedPoints, and decodedLevels runs decodeLevels over encodedLevels, on every read and
 * with a fresh list each time. Only the two encoded strings are data members, so the decoded lists
 * are never serialized.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace LormeTia
{
    [Serializable()]
    [DataContract()]
    public class GooglePolylineEncoded
    {
        #region "Members"
        /// <summary>
        /// Filled from the JSON key "levels", not "encodedLevels", because the DataMember Name sets
        /// the key.
        /// </summary>
        private string m_encodedLevels;
        private string m_encodedPoints;
        #endregion

        #region "Properties"
        [DataMember(Name = "levels")]
        public string encodedLevels
        {
            get
            {
                return m_encodedLevels;
            }
            set
            {
                m_encodedLevels = value;
            }
        }

        [DataMember(Name = "points")]
        public string encodedPoints
        {
            get
            {
                return m_encodedPoints;
            }
            set
            {
                m_encodedPoints = value;
            }
        }

        /// <summary>
        /// Decodes on every access, so repeated reads repeat the work. A null encodedPoints makes
        /// the getter throw, because decodePolyline dereferences its argument.
        /// </summary>
        public List<GooglePoint> decodedPoints
        {
            get
            {
                return decodePolyline(encodedPoints);
            }
        }

        public List<int> decodedLevels
        {
            get
            {
                return decodeLevels(encodedLevels);
            }
        }
        #endregion

        #region "Methods"
        /// <summary>
        /// Each value is a run of characters; subtracting 63 gives a chunk whose low five bits are
        /// data, least significant first, and whose 0x20 bit means another chunk follows. The
        /// assembled number's low bit marks a negative delta, recovered as ~(result &gt;&gt; 1).
        /// Deltas accumulate into lat and lng and are divided by 100000. For example, "A@": A=65
        /// gives chunk 2 and delta 1, @=64 gives chunk 1 and delta −1, so the point is (0.00001,
        /// −0.00001).
        /// </summary>
        public static List<GooglePoint> decodePolyline(string encoded)
        {

            List<GooglePoint> poly = new List<GooglePoint>();
            encoded.ToCharArray();
            int index = 0;
            int len = encoded.Length;
            // Running totals in units of 1e-5 degrees. Each point is an offset from the previous
            // one, and the first is an offset from zero.
            int lat = 0;
            int lng = 0;
            int b = 0;
            while (index < len)
            {
                int shift = 0;
                int result = 0;
                do
                {
                    // Past the end of the string the chunk is taken as 0, which ends the loop, so
                    // truncated input yields a partial value instead of an index error. If lat
                    // uses the last character, lng's delta becomes 0.
                    b = index < len ? encoded[index++] - 63 : 0;
                    result = result | (b & 0x1f) << shift;
                    shift = shift + 5;
                }
                while (b >= 0x20);
                var dlat = ((result & 1) != 0 ? ~(result >> 1) : (result >> 1));
                lat = lat + dlat;
                shift = 0;
                result = 0;
                do
                {
                    b = index < len ? encoded[index++] - 63 : 0;
                    result = result | (b & 0x1f) << shift;
                    shift = shift + 5;
                }
                while (b >= 0x20);
                var dlng = ((result & 1) != 0 ? ~(result >> 1) : (result >> 1));
                lng = lng + dlng;
                // Dividing an int by the double 1E+05 is floating-point division, so the
                // fractional degrees are kept.
                poly.Add(new GooglePoint() { lat = (lat / 1E+05), lng = (lng / 1E+05) });
            }
            return poly;
        }

        /// <summary>
        /// Reads characters with the same chunk scheme but appends every raw chunk b as it is read.
        /// A value spread over two chunks therefore adds two entries; "B" (66) adds [3].
        /// </summary>
        public static List<int> decodeLevels(string encoded)
        {
            encoded.ToCharArray();
            int index = 0;
            int len = encoded.Length;
            List<int> levels = new List<int>();
            while (index < len)
            {
                int b;
                int shift = 0;
                int result = 0;
                do
                {
                    b = index < len ? encoded[index++] - 63 : 0;
                    result = result | (b & 0x1f) << shift;
                    shift = shift + 5;

                    levels.Add(b);
                }
                while (b >= 0x20);
                shift = 0;
                result = 0;
            }
            return levels;
        }
        #endregion
    }
}
