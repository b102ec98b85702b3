/*
 * Data-contract enum of FDT commands: a read, two state writes and an initialize, numbered 0 to 3.
 */
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum FDT_CMD
    {
        [EnumMember]
        Read_FDT = 0,
        [EnumMember]
        Write_Updated_State = 1,
        [EnumMember]
        Write_Ready_State = 2,
        [EnumMember]
        Initialize_FDT = 3
    }
}
