// Small types the Pritatro C# files use and no file of the first commit holds, written from their
// callers with only the members they use.
using System;
using System.Globalization;

namespace Pritatro.Common.Communication.CommonUtil
{
    /// <summary>The kind of an ARS server record.</summary>
    public enum RecordType
    {
        Primary,
        Secondary
    }

    /// <summary>One way a connection authenticates (ConnectionInfo).</summary>
    public class AuthenticationInfo
    {
        public AuthenticationType Type { get; set; }
        public string Key { get; set; }
    }

    public enum OTAPConnectionType
    {
        None,
        Direct,
        Network
    }

    public enum PCRIPSystemType
    {
        DMR,
        Analog
    }

    public enum RPLocalType
    {
        Local,
        Remote
    }

    /// <summary>A unit of device memory: what FlashMemoryUnit implements in its IMemoryUnit region.</summary>
    public interface IMemoryUnit
    {
        string Address { get; }
        uint Size { get; }
        byte[] Data { get; }
        void ChargeUnit(string address, byte[] data, byte stuff, uint alignment);
        void ChargeUnit(string address, byte[] data);
        bool IsOverlaped(IMemoryUnit otherUnit);
        IMemoryUnit Clone();
        bool GetData(uint addr, uint size, out byte[] buffer);
    }
}

namespace Pritatro.Common.Communication.CommonUtil.Extensions
{
    public static class StringExtensions
    {
        /// <summary>The bytes a hex string spells, two digits a byte ("0A1B" gives 0x0A, 0x1B; an odd length gets a leading 0).</summary>
        public static byte[] ToBch(this string hex)
        {
            if (hex.Length % 2 == 1) hex = "0" + hex;
            byte[] bytes = new byte[hex.Length / 2];
            for (int i = 0; i < bytes.Length; i++)
                bytes[i] = byte.Parse(hex.Substring(i * 2, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            return bytes;
        }
    }
}

namespace Pritatro.Common.Communication.ProgrammingPackage
{
    /// <summary>The header of a flash programming package (RadioFPInfo).</summary>
    public class PackHeader
    {
        public uint Address { get; set; }
        public uint Length { get; set; }
    }
}

namespace Pritatro.Common.Communication.DataSourceAdapter
{
}
