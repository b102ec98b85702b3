using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum FDTType
    {
        [EnumMember]
        FDT_FDT         = 0,		/* Flash Descriptor Table */
        [EnumMember]
        FDT_FLASHSTRAP  = 1,		/* Flash Strap */
        [EnumMember]
        FDT_FIRMWARE    = 2,		/* Firmware files */
        [EnumMember]
        FDT_KEY         = 3,		/* Keys and keybinding */
        [EnumMember]
        FDT_CODEPLUG    = 4,		/* Codeplug */
        [EnumMember]
        FDT_FLASHPACKS  = 5,		/* Pointer to flash packs */
        [EnumMember]
        FDT_LOGGING_DATA= 6,		/* Logging Data */
        [EnumMember]
        FDT_RELEASE_INFO= 7,		/* Release information */
        [EnumMember]
        FDT_BAD_RECORD  = 8,		/* Bad Record */

        [EnumMember]
        FDT_DUMMY       = 9		    /* Dummy */
    }
}
