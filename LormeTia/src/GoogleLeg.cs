/*
 * Describes one leg of a Google Directions route: distance and duration as GoogleValuePair
 * objects, start and end coordinates as GooglePoint objects, two address strings and an ordered
 * list of GoogleStep objects. Each property's DataMember name matches the snake_case JSON key.
 * Renaming a C# property therefore leaves deserialization unaffected as long as the Name argument
 * stays the same, while changing a Name breaks the mapping for that key.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace LormeTia
{
    [Serializable()]
    [DataContract()]
    public class GoogleLeg
    {
        #region "Members"
        /// <summary>
        /// Holds the display text and the value for this leg, both as strings, with no numeric
        /// conversion.
        /// </summary>
        private GoogleValuePair m_distance;
        private GoogleValuePair m_duration;
        /// <summary>
        /// Coordinates from the JSON, left null when the key is missing, so callers reading lat or
        /// lng must expect a null point.
        /// </summary>
        private GooglePoint m_start_location;
        private GooglePoint m_end_location;
        /// <summary>
        /// Address text as delivered, with no parsing into parts.
        /// </summary>
        private string m_start_address;
        private string m_end_address;
        /// <summary>
        /// Keeps the order of the JSON array, which is the order in which the steps follow each
        /// other within the leg.
        /// </summary>
        private List<GoogleStep> m_steps;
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

        [DataMember(Name = "start_address")]
        public string start_address
        {
            get
            {
                return m_start_address;
            }
            set
            {
                m_start_address = value;
            }
        }

        [DataMember(Name = "end_address")]
        public string end_address
        {
            get
            {
                return m_end_address;
            }
            set
            {
                m_end_address = value;
            }
        }

        /// <summary>
        /// Null when the key is absent and an empty list for an empty array, so the two cases can
        /// be told apart.
        /// </summary>
        [DataMember(Name = "steps")]
        public List<GoogleStep> steps
        {
            get
            {
                return m_steps;
            }
            set
            {
                m_steps = value;
            }
        }
        #endregion
    }
}
