/*
 * Byte-sized enum of the two data-box ports; a default value means Port1, not UnKnown.
 */
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum FrodoDataBoxComponent : byte
    {
        [EnumMember]
        Port1 = 0,
        [EnumMember]
        Port2 = 1,
        [EnumMember]
        UnKnown = 2
    }
}
