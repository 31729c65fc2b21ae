using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace LormeTia
{
    [Serializable()]
    [DataContract()]
    public class GoogleRoute
    {
        #region "Members"
        /// <summary>
        /// Warning strings as given; an empty JSON array yields an empty list, not null.
        /// </summary>
        private List<string> m_warnings;
        /// <summary>
        /// The rectangle enclosing the route, as two GooglePoint corners.
        /// </summary>
        private GoogleBounds m_bounds;
        private string m_copyrights;
        /// <summary>
        /// Legs keep the JSON array order, and each leg carries its own ordered steps.
        /// </summary>
        private List<GoogleLeg> m_legs;
        /// <summary>
        /// Its decodedPoints give the whole route's path as a list of coordinates.
        /// </summary>
        private GooglePolylineEncoded m_overview_polyline;
        private string m_summary;
        /// <summary>
        /// An integer list taken straight from the waypoint_order JSON array, with its order
        /// preserved.
        /// </summary>
        private List<int> m_waypoint_order;
        #endregion

        #region "Properties"
        [DataMember(Name = "warnings")]
        public List<string> warnings
        {
            get
            {
                return m_warnings;
            }
            set
            {
                m_warnings = value;
            }
        }

        [DataMember(Name = "bounds")]
        public GoogleBounds bounds
        {
            get
            {
                return m_bounds;
            }
            set
            {
                m_bounds = value;
            }
        }

        [DataMember(Name = "copyrights")]
        public string copyrights
        {
            get
            {
                return m_copyrights;
            }
            set
            {
                m_copyrights = value;
            }
        }

        [DataMember(Name = "legs")]
        public List<GoogleLeg> legs
        {
            get
            {
                return m_legs;
            }
            set
            {
                m_legs = value;
            }
        }

        [DataMember(Name = "overview_polyline")]
        public GooglePolylineEncoded overview_polyline
        {
            get
            {
                return m_overview_polyline;
            }
            set
            {
                m_overview_polyline = value;
            }
        }

        [DataMember(Name = "summary")]
        public string summary
        {
            get
            {
                return m_summary;
            }
            set
            {
                m_summary = value;
            }
        }

        [DataMember(Name = "waypoint_order")]
        public List<int> waypoint_order
        {
            get
            {
                return m_waypoint_order;
            }
            set
            {
                m_waypoint_order = value;
            }
        }
        #endregion
    }
}
