/*
 * Event data pairing a DeviceInfo with a ushort session ID; the constructor sets both, and private
 * setters keep handlers from reassigning them.
 */
using System;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public class SwitchOverEventArgs : EventArgs
    {
        /// <summary>
        /// deviceInfo is stored as given, null included.
        /// </summary>
        public SwitchOverEventArgs(DeviceInfo deviceInfo, ushort sessionID)
        {
            DeviceInfo = deviceInfo;
            SessionID = sessionID;
        }
        [DataMember]
        public DeviceInfo DeviceInfo
        {
            get;
            private set;
        }

        [DataMember]
        public ushort SessionID
        {
            get;
            private set;
        }
    }
}
