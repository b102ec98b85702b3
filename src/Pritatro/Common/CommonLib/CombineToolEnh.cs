using System;
using System.IO;
using System.Linq;
using Pritatro.Common.Communication.CommonUtil;
using System.Collections.Generic;

namespace Pritatro.Common.CommonLib
{
    /// <summary>
    /// Class definition of COMBINED data with trailed PBA and configurable object(s) in extended canned data file to send in fire hose.
    /// </summary>
    public class CombineToolEnh : CombineTool
    {
        /// <summary>
        /// Serialize an object of any type to byte array
        /// </summary>
        /// <param name="obj">Given object to be serialized</param>
        /// <returns>Serialized byte array</returns>
        public static byte[] SerializeObject(object obj)
        {
            byte[] bytes = new byte[0];

            // BinaryFormatter writes the object graph into the memory stream, so ToArray returns
            // the complete serialized form.
            using (var ms = new MemoryStream())
            {
                var bf = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                bf.Serialize(ms, obj);
                bytes = ms.ToArray();
            }

            return bytes;
        }

        public static byte[] Encode(byte[] pbaBytes, 
                                    Communication.CommonUtil.DeviceInfo deviceInfo, 
                                    List<KeyValuePair<ObjectIdentifier, Object>> objKeyValuePairList)
        {
            // Device info is serialized with BinaryFormatter so the byte-array overload can frame
            // it like the PBA.
            var deviceInfo_bytes = SerializeObject(deviceInfo);
            return Encode(pbaBytes, deviceInfo_bytes, objKeyValuePairList);
        }

        public static byte[] Encode(byte[] pbaBytes, 
                                    byte[] devBytes,
                                    List<KeyValuePair<ObjectIdentifier, Object>> objKeyValuePairList)
        {
            using (var ms = new MemoryStream())
            {
                //
                // Write copyright header to the stream
                // -------------------------------------------------
                Communication.CommonUtil.CopyrightHandler.WriteCopyrightHeader(ms);
                
                using (Stream s = EnDecryptStreamHelper.Instance.GetZippingAndEncryptingStream( ms ))
                using (var bw = new BinaryWriter(s))
                {
                    bw.Write(CombineTool.MagicHeader);
                    bw.Write(CombineTool.Version);
                    // Each length is written as a four-byte int before its bytes, because
                    // Write(byte[]) adds no length of its own; DecodeEnh relies on this prefix.
                    bw.Write(pbaBytes.Length);
                    bw.Write(pbaBytes);
                    bw.Write(devBytes.Length);
                    bw.Write(devBytes);

                // Extra objects get a four-byte identifier ahead of their length, unlike the PBA
                // and device info. The loop sits inside the writer's using block.
                foreach( var pair in objKeyValuePairList )
                {
                    int objKey = (int)pair.Key;
                    var objTypeBytes = SerializeObject(pair.Value);

                    bw.Write(objKey);
                    bw.Write(objTypeBytes.Length);
                    bw.Write(objTypeBytes);
                    }
                }

                // ToArray runs after the wrapping stream is disposed, so the compressed, encrypted
                // data has been flushed into ms.
                byte[] combinedData = ms.ToArray();
                return combinedData;
            }
        }
 
        public static List<KeyValuePair<ObjectIdentifier, byte[]>> DecodeEnh(byte[] combinedData)
        {
            byte[] inputStreamessBytes = Communication.CommonUtil.CopyrightHandler.RemoveCopyRightHeader(combinedData);
            byte[] decryptedPayload = EnDecryptStreamHelper.Instance.DecryptAndUnzipByteArray(inputStreamessBytes);

            // Parsing starts just past the magic header and version, which Encode writes before
            // the first length.
            int offset = CombineTool.MagicHeader.Length + CombineTool.Version.Length;
            int maxOffset = decryptedPayload.Length;

            List<KeyValuePair<ObjectIdentifier, byte[]>> objKeyValPairList = new List<KeyValuePair<ObjectIdentifier, byte[]>>();

            int objIdInt;
            ObjectIdentifier objId;
            int objBytesLength;

            if ( CombineTool.IsPbaPlus(decryptedPayload) )
            { 
                int objCount = 0;

                // Go through the byte array to extract all objects
                // The first two objects (PBA and device info) are stored without identifier
                while (offset < maxOffset)
                {
                    // Entries 0 and 1 have no identifier on the wire, so their identifiers come
                    // from the loop count. For a 10-byte PBA at offset h, the length is read at h,
                    // the data is h+4 to h+13, and the next entry starts at h+14.
                    if (objCount < 2)
                    {
                        objId = (ObjectIdentifier)objCount;
                        objBytesLength = BitConverter.ToInt32(decryptedPayload, offset);
                        offset += sizeof(Int32);
                    }
                    else
                    {
                        objIdInt = BitConverter.ToInt32(decryptedPayload, offset);
                        offset += sizeof(Int32);

                        objId = (ObjectIdentifier)objIdInt;
                        objBytesLength = BitConverter.ToInt32(decryptedPayload, offset);
                        offset += sizeof(Int32);
                    }

                    // Values stay as raw serialized bytes; callers must deserialize them.
                    objKeyValPairList.Add(new KeyValuePair<ObjectIdentifier, byte[]>(
                        objId, decryptedPayload.Skip(offset).Take(objBytesLength).ToArray()));
                    offset += objBytesLength;
                    objCount++;
                }
            }
            else
            {
                // assume it is PBA file
                List<KeyValuePair<ObjectIdentifier, byte[]>> objKeyValPairListSimple = new List<KeyValuePair<ObjectIdentifier, byte[]>>( );
                // A payload without the PBA-plus format is taken whole as the PBA, and an empty
                // device info entry keeps the same two leading entries as the framed case.
                objKeyValPairListSimple.Add(new KeyValuePair<ObjectIdentifier, byte[]>(ObjectIdentifier.PbaObject, decryptedPayload));
                objKeyValPairListSimple.Add(new KeyValuePair<ObjectIdentifier, byte[]>(ObjectIdentifier.DeviceInfo, new byte[0]));
                return objKeyValPairListSimple;
            }

            return objKeyValPairList;
        }

    };
}
