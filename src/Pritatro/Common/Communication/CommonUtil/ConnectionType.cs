/*
 * Flags enum of connection kinds with one bit each, so values can be combined; for example, VCOM |
 * RS232 is 0x3.
 */
using System;
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract, Flags]
    public enum ConnectionType
    {
        /// <summary>
        /// None is 0, so HasFlag(None) is true for every value; use == to test for it.
        /// </summary>
        [EnumMember]
        None = 0,
        [EnumMember]
        VCOM = 0x1 << 0,
        [EnumMember]
        RS232 = 0x1 << 1,
        [EnumMember]
        NetAdapter = 0x1 << 2,
        [EnumMember]
        LENetwork = 0x1 << 3,
        [EnumMember]
        Otap = 0x1 << 4,
        [EnumMember]
        Bluetooth = 0x1 << 5,
        [EnumMember]
        WIFI = 0x1 << 6,
        [EnumMember]
        Fudally = 0x1 << 7,
        [EnumMember]
        Provisioning = 0x1 << 8,
        [EnumMember]
        DMR3Network = 0x1 << 9,
        [EnumMember]
        VirtualConnection = 0x1 << 10,
        /// <summary>
        /// Any sets all 16 low bits, which covers the eleven defined bits 0x1 through 0x400.
        /// </summary>
        [EnumMember]
        Any = 0xFFFF
    }
}
