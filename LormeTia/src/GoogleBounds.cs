/*
 * Holds the two corner points of a rectangular area read from Google Directions JSON. The
 * DataMember names map the "northeast" and "southwest" keys onto GooglePoint values.
 */
using System;
using System.Runtime.Serialization;

namespace LormeTia
{
    [Serializable()]
    [DataContract()]
    public class GoogleBounds
    {
        #region "Members"
        /// <summary>
        /// Stays null when the JSON lacks the key. Nothing here checks that northeast lies north
        /// and east of southwest.
        /// </summary>
        private GooglePoint m_northeast;
        private GooglePoint m_southwest;
        #endregion

        #region "Properties"
        [DataMember(Name = "northeast")]
        public GooglePoint northeast
        {
            get
            {
                return m_northeast;
            }
            set
            {
                m_northeast = value;
            }
        }

        [DataMember(Name = "southwest")]
        public GooglePoint southwest
        {
            get
            {
                return m_southwest;
            }
            set
            {
                m_southwest = value;
            }
        }
        #endregion
    }
}
