/*
 * Holds one latitude and longitude pair in decimal degrees. The JSON keys "lat" and "lng" map onto
 * doubles, and decodePolyline in GooglePolylineEncoded builds instances of this type directly.
 */
using System;
using System.Runtime.Serialization;

namespace LormeTia
{
    [Serializable()]
    [DataContract()]
    public class GooglePoint
    {
        #region "Members"
        /// <summary>
        /// A missing key leaves the value at its default of 0.0.
        /// </summary>
        private double m_lat;
        private double m_lng;
        #endregion

        #region "Properties"
        [DataMember(Name = "lat")]
        public double lat
        {
            get
            {
                return m_lat;
            }
            set
            {
                m_lat = value;
            }
        }

        [DataMember(Name = "lng")]
        public double lng
        {
            get
            {
                return m_lng;
            }
            set
            {
                m_lng = value;
            }
        }
        #endregion
    }
}
