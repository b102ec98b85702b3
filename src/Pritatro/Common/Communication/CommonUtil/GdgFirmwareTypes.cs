/*
 * Gdg firmware type codes with explicit odd values; zero matches no member.
 */
namespace Pritatro.Common.Communication.CommonUtil
{
    public enum GdgFirmwareTypes
    {
       OmapPortableFw    = 7,
       OmapMobileFw = 9,
       FreonPortableFw = 11,
       FreonMobileFw = 13
    }
}
