/*
 * Defines data-contract classes that together describe a nested directions result:
 * GoogleDirectionsResultAdv holds a status string and a list of routes, each GoogleRoute holds
 * legs, each GoogleLeg holds steps, and points, bounds, text/value pairs and encoded polylines
 * fill in the details. Each public property reads and writes a private backing field and carries a
 * DataMember Name, which sets the key used when a data contract serializer reads or writes the
 * object, so renaming a property keeps its key but changing a Name does not. No member has an
 * initializer, so any part absent from the input stays null, or 0 for coordinates.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace MobileEntities.Models
{
    /// <summary>
    /// A single coordinate pair; lat and lng are plain doubles with no range check, so any value
    /// read in is kept unchanged.
    /// </summary>
    [Serializable, DataContract]
    public class GooglePoint
    {

        /// <summary>
        /// Fields with no access modifier, such as this one, are private by default, the same as
        /// the fields marked private.
        /// </summary>
        double  m_lat;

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

        private double m_lng;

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
    }
    /// <summary>
    /// Two corners of a rectangle, northeast and southwest, each a GooglePoint that stays null if
    /// its key was missing.
    /// </summary>
    [Serializable, DataContract]
    public class GoogleBounds
    {
        private GooglePoint m_northeast;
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

        GooglePoint m_southwest;

        [DataMember(Name ="southwest")]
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
    }

    /// <summary>
    /// Pairs a display text with a value; both are kept as strings, so a caller that needs a number
    /// parses value itself.
    /// </summary>
    [Serializable, DataContract]
    public class GoogleValuePair
    {
        private string m_text;

        [DataMember(Name="text")]
        public string text
        {
            get
            {
                return m_text;
            }

            set
            {
                m_text = value;
            }
        }

        private string m_value;

        [DataMember(Name="value")]
        public string value
        {
            get
            {
                return m_value;
            }

            // Inside this setter, value names the implicit setter parameter, not the property of
            // the same name, so the line stores the incoming value into m_value rather than
            // reading the property.
            set
            {
                m_value = value;
            }
        }
    }

    /// <summary>
    /// Keeps a polyline as its two encoded strings, levels and points; nothing in these classes
    /// decodes them into GooglePoint values.
    /// </summary>
    [Serializable, DataContract]
    public class GooglePolylineEncoded
    {
        private string m_encodedLevels;

        [DataMember(Name="levels")]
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

        string m_encodedPoints;

        [DataMember(Name="points")]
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
    }

    /// <summary>
    /// One step within a leg: distance and duration as text/value pairs, start and end points, a
    /// travel mode, instruction text and the step's own encoded polyline.
    /// </summary>
    [Serializable, DataContract]
    public class GoogleStep
    {
        GoogleValuePair m_distance;

        [DataMember(Name="distance")]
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

        private GoogleValuePair m_duration;

        [DataMember(Name="duration")]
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

        GooglePoint m_start_location;

        [DataMember(Name="start_location")]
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

        private GooglePoint m_end_location;

        [DataMember(Name="end_location")]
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

        private string m_travel_mode;

        [DataMember(Name="travel_mode")]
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

        private string m_html_instructions;

        /// <summary>
        /// Stored exactly as received, markup included; nothing here strips or escapes it.
        /// </summary>
        [DataMember(Name="html_instructions")]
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

        GooglePolylineEncoded m_polyline;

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
    }

    /// <summary>
    /// One leg shares the distance, duration and point members with GoogleStep but adds start and
    /// end address strings and the ordered list of steps that make it up.
    /// </summary>
    [Serializable, DataContract]
    public class GoogleLeg
    {
        private GoogleValuePair m_distance;

        [DataMember(Name="distance")]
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

        private GoogleValuePair m_duration;

        [DataMember(Name="duration")]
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

        private GooglePoint m_start_location;

        [DataMember(Name="start_location")]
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

        GooglePoint m_end_location;

        [DataMember(Name="end_location")]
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

        private string m_start_address;

        [DataMember(Name="start_address")]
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

        private string m_end_address;

        [DataMember(Name="end_address")]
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
        /// Null, not empty, when the key is absent, so walking routes, then legs, then steps needs
        /// a null check at each level.
        /// </summary>
        private List<GoogleStep> m_steps;

         [DataMember(Name="steps")]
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
    }

    [Serializable, DataContract]
    public class GoogleRoute
    {
        private List<String> m_warnings;

        [DataMember(Name="warnings")]
        public List<String> warnings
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

        GoogleBounds m_bounds;

        [DataMember(Name="bounds")]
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

        private string m_copyrights;

        [DataMember(Name="copyrights")]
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

        private List<GoogleLeg> m_legs;

        [DataMember(Name="legs")]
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

        /// <summary>
        /// This route-level encoded line is separate from the polyline each GoogleStep carries.
        /// </summary>
        GooglePolylineEncoded m_overview_polyline;

        [DataMember(Name="overview_polyline")]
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

        private string m_summary;

        [DataMember(Name="summary")]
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

        /// <summary>
        /// Kept as a list of integers in the order received.
        /// </summary>
        private List<int> m_waypoint_order;

         [DataMember(Name="waypoint_order")]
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
    }

    /// <summary>
    /// Root of the tree; status is a plain string with no mapping to fixed values, so callers
    /// compare its text themselves before reading routes, which may be null or empty.
    /// </summary>
    [Serializable, DataContract]
    public class GoogleDirectionsResultAdv
    {
        private List<GoogleRoute> m_routes;

        [DataMember(Name="routes")]
        public List<GoogleRoute> routes
        {
            get
            {
                return m_routes;
            }

            set
            {
                m_routes = value;
            }
        }

        private string m_status;

        [DataMember(Name="status")]
        public string status
        {
            get
            {
                return m_status;
            }

            set
            {
                m_status = value;
            }
        }
    }
}
