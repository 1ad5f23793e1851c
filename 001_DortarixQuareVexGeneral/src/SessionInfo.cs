/*
 * Holds a fixed description of one interaction session: its type, the sending and receiving
 * parties, the media type and a call site number. All values are given to the constructor and can
 * only be read afterwards, and the class is marked serializable.
 */
namespace Dortarix.QuareVex.General
{
    using System;
    using System.Runtime.CompilerServices;
    [Serializable]
    public class SessionInfo
    {
        /// <summary>
        /// Each field is readonly, so after construction an instance never changes.
        /// </summary>
        private readonly int _callSiteID;
        private readonly string _from;
        private readonly string _fromAddress;
        private readonly string _fromDisplayName;
        private readonly InteractionMediaType _mediaType;
        private readonly string _to;
        private readonly string _toAddress;
        private readonly string _toDisplayName;
        private readonly SessionType _type;

        /// <summary>
        /// This shorter constructor passes the call on to the full constructor with null for both
        /// addresses and both display names. Sessions built this way return null from FromAddress,
        /// FromDisplayName, ToAddress and ToDisplayName.
        /// </summary>
        public SessionInfo(SessionType sessionType, string from, string to, InteractionMediaType mediaType, int callSiteID) : this(sessionType, from, null, null, to, null, null, mediaType, callSiteID)
        {
        }

        /// <summary>
        /// Arguments are stored exactly as given. Nothing is checked, so any of the strings may be
        /// null or empty.
        /// </summary>
        public SessionInfo(SessionType sessionType, string from, string fromAddress, string fromDisplayName, string to, string toAddress, string toDisplayName, InteractionMediaType mediaType, int callSiteID)
        {
            this._type = sessionType;
            this._from = from;
            this._fromAddress = fromAddress;
            this._fromDisplayName = fromDisplayName;
            this._to = to;
            this._toAddress = toAddress;
            this._toDisplayName = toDisplayName;
            this._mediaType = mediaType;
            this._callSiteID = callSiteID;
        }

        public int CallSiteID
        {
            get
            {
                return this._callSiteID;
            }
        }

        /// <summary>
        /// From, FromAddress and FromDisplayName each return their own constructor argument. No
        /// property falls back to another, so a null address stays null even when From has a value.
        /// </summary>
        public string From
        {
            get
            {
                return this._from;
            }
        }

        public string FromAddress
        {
            get
            {
                return this._fromAddress;
            }
        }

        public string FromDisplayName
        {
            get
            {
                return this._fromDisplayName;
            }
        }

        public InteractionMediaType MediaType
        {
            get
            {
                return this._mediaType;
            }
        }

        public string To
        {
            get
            {
                return this._to;
            }
        }

        public string ToAddress
        {
            get
            {
                return this._toAddress;
            }
        }

        public string ToDisplayName
        {
            get
            {
                return this._toDisplayName;
            }
        }

        public SessionType Type
        {
            get
            {
                return this._type;
            }
        }

    }
}
