/*
 * Top-level object for a Google Directions response. A data-contract serializer fills routes with
 * GoogleRoute objects and status with the response's status text, and the route, leg and step
 * types nest beneath it.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace LormeTia
{
    [Serializable()]
    [DataContract()]
    public class GoogleDirectionsResult
    {
        #region "Members"
        /// <summary>
        /// Null if the JSON has no routes key; an empty JSON array yields an empty list instead.
        /// </summary>
        private List<GoogleRoute> m_routes;
        /// <summary>
        /// Kept as raw text, so callers compare status strings themselves.
        /// </summary>
        private string m_status;
        #endregion

        #region "Properties"
        [DataMember(Name = "routes")]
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

        [DataMember(Name = "status")]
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
        #endregion
    }
}
