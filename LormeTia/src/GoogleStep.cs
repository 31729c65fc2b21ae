/*
 * Describes a single step within a leg: distance and duration pairs, start and end points, the
 * travel mode, the instruction text and an encoded polyline for the step's own path. It mirrors
 * the JSON step object key for key through DataMember names. It shares its GoogleValuePair,
 * GooglePoint and GooglePolylineEncoded types with GoogleLeg and GoogleRoute.
 */
using System;
using System.Runtime.Serialization;

namespace LormeTia
{
    [Serializable()]
    [DataContract()]
    public class GoogleStep
    {
        #region "Members"
        /// <summary>
        /// Distance and duration each arrive as a text-and-value pair of strings, so any arithmetic
        /// needs parsing first.
        /// </summary>
        private GoogleValuePair m_distance;
        private GoogleValuePair m_duration;
        private GooglePoint m_start_location;
        private GooglePoint m_end_location;
        /// <summary>
        /// Raw mode text, not mapped to an enum, so any value deserializes.
        /// </summary>
        private string m_travel_mode;
        /// <summary>
        /// Kept as the HTML markup the JSON holds. Nothing here strips tags, so showing it as plain
        /// text needs separate handling.
        /// </summary>
        private string m_html_instructions;
        /// <summary>
        /// Covers only this step, and its decodedPoints give just the step's own path.
        /// </summary>
        private GooglePolylineEncoded m_polyline;
        #endregion

        #region "Properties"
        [DataMember(Name = "distance")]
        public GoogleValuePair distance
        {
            get
            {
                return m_distance;
            }
            set
            {
                m_distance = value;
            }
        }

        [DataMember(Name = "duration")]
        public GoogleValuePair duration
        {
            get
            {
                return m_duration;
            }
            set
            {
                m_duration = value;
            }
        }

        [DataMember(Name = "start_location")]
        public GooglePoint start_location
        {
            get
            {
                return m_start_location;
            }
            set
            {
                m_start_location = value;
            }
        }

        [DataMember(Name = "end_location")]
        public GooglePoint end_location
        {
            get
            {
                return m_end_location;
            }
            set
            {
                m_end_location = value;
            }
        }

        [DataMember(Name = "travel_mode")]
        public string travel_mode
        {
            get
            {
                return m_travel_mode;
            }
            set
            {
                m_travel_mode = value;
            }
        }

        [DataMember(Name = "html_instructions")]
        public string html_instructions
        {
            get
            {
                return m_html_instructions;
            }
            set
            {
                m_html_instructions = value;
            }
        }

        [DataMember(Name = "polyline")]
        public GooglePolylineEncoded polyline
        {
            get
            {
                return m_polyline;
            }
            set
            {
                m_polyline = value;
            }
        }
        #endregion
    }
}
