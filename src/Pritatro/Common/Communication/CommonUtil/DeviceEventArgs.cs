/*
 * Event arguments holding one DeviceInfo. Its setter is private, so only the constructor or a data
 * contract serializer fills it.
 */
using System;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public class DeviceEventArgs : EventArgs
    {
        public DeviceEventArgs(DeviceInfo deviceInfo)
        {
            this.DeviceInfo = deviceInfo;
        }

        [DataMember]
        public DeviceInfo DeviceInfo { get; private set; }
    }
}
