/*
 * Data-contract enum naming the active radio kind; UNKNOWN is 0, so a default value reads as
 * UNKNOWN.
 */
using System.Net.NetworkInformation;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using Pritatro.Common.Communication.CommonUtil;
using Pritatro.Common.Communication.DataSourceAdapter;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum ActiveTransRadioType
    {
        [EnumMember]
        UNKNOWN         = 0,
        [EnumMember]
        LegacyRadio     = 1,
        [EnumMember]
        FrodoRadio      = 2,
        /// <summary>
        /// The member name is what the contract serializes, spelling included.
        /// </summary>
        [EnumMember]
        NotAvailble     = 3
    }
}
