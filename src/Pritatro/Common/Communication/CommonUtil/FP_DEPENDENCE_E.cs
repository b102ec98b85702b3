/*
 * Data-contract enum of FP dependence kinds, with NONE as the zero default.
 */
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum FP_DEPENDENCE_E
    {
        [EnumMember]
        NONE = 0,
        [EnumMember]
        SELECT_DISABLE = 1,
        [EnumMember]
        UNSELECT_ENABLE = 2,
    }
}
