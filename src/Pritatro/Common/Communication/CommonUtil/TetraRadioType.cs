/*
 * Enumerates radio types as a data contract, so serializers send each value by its member name.
 */
using System.Runtime.Serialization;
namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum TetraRadioType 
    {
        /// <summary>
        /// Zero makes UNKNOWN the default for any unset field of this type.
        /// </summary>
        [EnumMember]
        UNKNOWN = 0,
        [EnumMember]
        CONTROL_HEAD = 1,
        [EnumMember]
        TRANSCEIVER = 2,
        [EnumMember]
        NORMAL = 3,
        [EnumMember]
        DATABOX_PORT1 = 4,
        [EnumMember]
        DATABOX_PORT2 = 5,
    };
}
