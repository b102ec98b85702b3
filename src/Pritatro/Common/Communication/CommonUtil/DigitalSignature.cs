/*
 * Wraps signature bytes so they can travel as a data contract.
 */
using System;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    [Serializable]
    public class DigitalSignature
    {
        [DataMember]
        public byte[] Signature { get; set; }
    }
}
