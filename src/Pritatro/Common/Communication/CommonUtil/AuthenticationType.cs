using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    /// <summary>
    /// This prototype is used to indicate the prov authentication type that supports by a LP/LE
    /// </summary>
    [DataContract]
    public enum AuthenticationType:short
    {
        [EnumMember]
        None = -1,
        [EnumMember]
        PreSharedKey = 0,
        [EnumMember]
        Certificate = 1,
        [EnumMember]
        PasswordIndex = 2
    }
}
