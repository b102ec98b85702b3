using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum FPGAStatus : byte
    {
        [EnumMember]
        None = 0,//Not Support Frodo   
        [EnumMember]
        Empty = 1,//Empty, No FPGA in the slot
        [EnumMember]
        Inactive = 2,//Inactive, CI Port and data port would not listen to any transaction data from the air , 
        [EnumMember]
        Active = 3//Active, , CI Port and data port listen to transaction data from the air , 
    }
}
