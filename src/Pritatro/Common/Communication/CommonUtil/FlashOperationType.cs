/*
 * Flash operation kinds; NONE is 2, so a default-initialized value reads as BACKUP.
 */
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum FlashOperationType
    {
        [EnumMember]
        BACKUP  = 0,
        [EnumMember]
        RESTORE = 1,
        [EnumMember]
        NONE    = 2
    }
}
