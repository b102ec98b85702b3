/*
 * Holds one pre-shared key record as three plain strings, filled by the constructor or set later,
 * with no validation.
 */
using System;

namespace Pritatro.Common.Communication.CommonUtil
{
    public class LocalPreSharedKey
    {
        public LocalPreSharedKey() { }
        public LocalPreSharedKey(string guid, string id, string key)
        {
            Guid = guid;
            Id = id;
            Key = key;
        }
        public string Guid { get; set; }
        public string Id { get; set; }

        public string Key { get; set; }
    }
}
