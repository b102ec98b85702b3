/*
 * An abstract DeviceInfo subtype whose KnownType attributes let data contracts carry PCRDeviceInfo
 * or AstroDeviceInfo wherever this type is declared.
 */
using System.Runtime.Serialization;
using System; 

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    [KnownType(typeof(PCRDeviceInfo))]
    [KnownType(typeof(AstroDeviceInfo))]
    [Serializable]
    public abstract class ExtendedDeviceInfo : DeviceInfo
    {
        protected ExtendedDeviceInfo() : base()
        { 
        }
    }
}
