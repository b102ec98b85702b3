/*
 * Serializable data-contract holder of IP system settings: local and remote endpoint values, a TCP
 * port range, a key and identifiers. It has no logic apart from its constructor, which sets
 * SystemType to DMR.
 */
using System;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [Serializable]
    [DataContract]
    public class PCRIPSystemInfo
    {
        [DataMember]
        public PCRIPSystemType SystemType
        {
            get;
            set;
        }
        [DataMember]
        public RPLocalType LocalType
        {
            get;
            set;
        }
        /// <summary>
        /// The array is stored and returned by reference, so a caller that changes its contents
        /// afterwards also changes this object's key.
        /// </summary>
        [DataMember]
        public byte[] AuthenticationKey
        {
            get;
            set;
        }
        [DataMember]
        public uint LocalID
        {
            get;
            set;
        }
        [DataMember]
        public uint LocalUDPPort
        {
            get;
            set;
        }
        [DataMember]
        public uint LocalTCPPort
        {
            get;
            set;
        }
        /// <summary>
        /// uint allows values above 65535, and no setter limits the range or checks MinTCPPort
        /// against MaxTCPPort.
        /// </summary>
        [DataMember]
        public uint MinTCPPort
        {
            get;
            set;
        }
        [DataMember]
        public uint MaxTCPPort
        {
            get;
            set;
        }
        [DataMember]
        public string RemoteHostNameOrAddress
        {
            get;
            set;
        }
        [DataMember]
        public uint RemotePort
        {
            get;
            set;
        }
        [DataMember]
        public string SystemAlias
        {
            get;
            set;
        }
        [DataMember]
        public uint DeviceVersion
        {
            get;
            set;
        }
        [DataMember]
        public uint NetworkID
        {
            get;
            set;
        }
        /// <summary>
        /// DataContractSerializer does not call constructors, so the DMR default applies only to
        /// objects created with new.
        /// </summary>
        public PCRIPSystemInfo()
        {
            SystemType = PCRIPSystemType.DMR;
        }

    }
}
