using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum DeviceMode
    {
        [EnumMember]
        UNKNOWN = 7,
        [EnumMember]
        NORMAL = 0,	/* Normal mode */
        [EnumMember]
        CHARGING = 1,	/* Charging mode */
        [EnumMember]
        KERNEL = 2,	/* Kernel mode */
        [EnumMember]
        FLASHSTRAP = 8,	/* Flash Strapping mode */
        [EnumMember]
        RP = 3,          /* Radio Programming Mode entered via a key strap  */
        [EnumMember]
        FRODO_DATABOX = 9,/*Frodo databox mode*/
        [EnumMember]
        MASS_STORAGE = 10,

        [EnumMember]
        DEVICE_OFF = 11, /* Device is in power off mode */
    }
}
