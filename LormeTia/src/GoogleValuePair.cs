/*
 * Pairs a readable text with its value for a distance or duration. Both are held as strings taken
 * from the JSON keys "text" and "value".
 */
using System;
using System.Runtime.Serialization;

namespace LormeTia
{
    [Serializable()]
    [DataContract()]
    public class GoogleValuePair
    {
        #region "Members"
        private string m_text;
        private string m_value;
        #endregion

        #region "Properties"
        [DataMember(Name = "text")]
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

        /// <summary>
        /// Because the property is named value, the contextual keyword value inside its setter is
        /// still the incoming argument that gets stored.
        /// </summary>
        [DataMember(Name = "value")]
        public string value
        {
            get
            {
                return m_value;
            }
            set
            {
                m_value = value;
            }
        }
        #endregion
    }
}
