/*
 * Describes one connection by its type, location, unique address, session ID, inactivity timeout,
 * authentication data, device instance, OTAP type and TLS-PSK choice.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    [Serializable]
    public class ConnectionInfo
    {
        [DataMember]
        public ConnectionType ConnectionType { get; set; }

        [DataMember]
        public string Location { get; set; }

        [DataMember]
        public string UniqueAddress { get; set; }

        [DataMember]
        public UInt16 SessionID { get; set; }

        [DataMember]
        public int InactivityTimeout { get; set; }

        [DataMember]
        [OptionalField]
        public List<AuthenticationInfo> AuthInfoList;

        /// <summary>
        /// AuthInfo has no DataMember, so the data contract serializer skips it. The JsonProperty
        /// attribute opts it in for Newtonsoft.Json.
        /// </summary>
        [Newtonsoft.Json.JsonProperty]
        public AuthenticationInfo AuthInfo { get; set; }

        [DataMember]
        public string DeviceInstance { get; set; }

        /// <summary>
        /// Compares only type, location and address, and returns false for null. The string checks
        /// are ordinal and case-sensitive, and two null values count as equal.
        /// </summary>
        public bool Match(ConnectionInfo other)
        {
            if (other == null)
            {
                return false;
            }

            if (this.ConnectionType != other.ConnectionType)
            {
                return false;
            }

            if (Location != other.Location)
            {
                return false;
            }

            if (UniqueAddress != other.UniqueAddress)
            {
                return false;
            }

            return true;
        }

        [DataMember]
        public OTAPConnectionType OtapConnectionType { get; set; }
      
        /// <summary>
        /// Null means unset, which is distinct from false.
        /// </summary>
        [DataMember]
        public bool? TlsPsk { get; set; } = null;
    }
}
