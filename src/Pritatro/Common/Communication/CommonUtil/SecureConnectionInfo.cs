/*
 * Holds a radio's IPAddress and port. UInt16 limits the port to 0 through 65535.
 */
using System;
using System.Net;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    [Serializable]
    public class SecureConnectionInfo
    {
        [DataMember]
        public IPAddress RadioIP { get; set; }

        [DataMember]
        public UInt16 RadioPort { get; set; }
    }
}
