/*
 * Holds a server name with its RecordType, both set through the constructor and carried as a data
 * contract or in binary serialization.
 */
using System;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [Serializable]
    [DataContract]    
    public class ARSServerList
    {
        [DataMember]
        public string ServerName { get; set; }

        [DataMember]
        public RecordType ServerType { get; set; }

        public ARSServerList(string serverName, RecordType serverType)
        {
            ServerName=serverName;
            ServerType=serverType;
        }
    }
}
