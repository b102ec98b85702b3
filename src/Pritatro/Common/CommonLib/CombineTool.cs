using Pritatro.Common.BinarySerializer;
using Pritatro.Common.Communication.CommonUtil;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;

namespace Pritatro.Common.CommonLib
{
    public class CombineTool
    {
        /// <summary>
        /// Serializes the device info to UTF-8 JSON with the shared settings, then builds the
        /// container from the two byte arrays.
        /// </summary>
        public static byte[] Encode(byte[] pbaBytes, object deviceInfo)
        {
            var deviceInfoBytes = SerializeDeviceInfo(deviceInfo);
            return Encode(pbaBytes, deviceInfoBytes);

        }

        /// <summary>
        /// Produces indented JSON in which each object carries its type name, so
        /// DeserializeToDeviceInfo can rebuild the concrete type using the same settings.
        /// </summary>
        public static byte[] SerializeDeviceInfo(object deviceInfo)
        {
            var serializedDeviceInfo = JsonConvert.SerializeObject(deviceInfo, options);
            return Encoding.UTF8.GetBytes(serializedDeviceInfo);
        }
        /// <summary>
        /// Combine PBA and device info to a byte array. 
        /// </summary>
        /// <param name="pbaBytes"></param>
        /// <returns></returns>
        public static byte[] Encode(byte[] pbaBytes, byte[] deviceInfo)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                Pritatro.Common.Communication.CommonUtil.CopyrightHandler.WriteCopyrightHeader(ms);
                using (Stream innerStream = EnDecryptStreamHelper.Instance.GetZippingAndEncryptingStream(ms))
                {
                    using (BinaryWriter writer = new BinaryWriter(innerStream))
                    {
                        // BinaryWriter writes the char array as UTF-8, which for these ASCII
                        // characters gives the same four bytes as MagicHeaderBytes. Int32 lengths
                        // are written little-endian, and byte arrays are written raw with no
                        // prefix of their own.
                        writer.Write(MagicHeader);
                        writer.Write(Version);
                        writer.Write((Int32)pbaBytes.Length);
                        writer.Write(pbaBytes);
                        writer.Write((Int32)deviceInfo.Length);
                        writer.Write(deviceInfo);
                    }
                }
                // ToArray runs only after the inner using blocks end, so the zipping and
                // encrypting stream has been disposed and has pushed its final bytes into ms.
                return ms.ToArray();
            }
        }

        /// <summary>
        /// Reads the device info bytes from a file as they are, without JSON serialization.
        /// </summary>
        public static byte[] Encode(string encryptedSerializedPbaFilePath, int serializedPbaDataLength, string deviceInfoFilePath)
        {
            byte[] deviceInfo = File.ReadAllBytes(deviceInfoFilePath);
            return Encode(encryptedSerializedPbaFilePath, serializedPbaDataLength, deviceInfo);

        }

        public static byte[] Encode(string encryptedSerializedPbaFilePath, int serializedPbaDataLength, object deviceInfo)
        {
            var serializedDeviceInfo = SerializeDeviceInfo(deviceInfo);
            return Encode(encryptedSerializedPbaFilePath, serializedPbaDataLength, serializedDeviceInfo);

        }

        /// <summary>
        /// Streams an encrypted PBA file into the container through a temporary file instead of
        /// loading the PBA whole. serializedPbaDataLength is written as the PBA length without
        /// being checked, so it must equal the number of bytes the decrypting read stream yields.
        /// Decode and DecodeDeviceInfo rely on it to find where the device-info length sits.
        /// </summary>
        public static byte[] Encode(string encryptedSerializedPbaFilePath, int serializedPbaDataLength, byte[] deviceInfo)
        {
            var tmpCombinedFile = System.IO.Path.GetTempFileName();
            // DeleteOnClose removes the temp file when this handle is disposed. The share flags
            // let the second, write-only crypto stream open the same path while this handle stays
            // open.
            using (var tempStream = new FileStream(tmpCombinedFile, FileMode.Open, FileAccess.ReadWrite, FileShare.Read | FileShare.Write | FileShare.Delete, 4096, FileOptions.DeleteOnClose))
            {
                using (Stream innerStream = EnDecryptStreamHelper.Instance.CreateCryptoFlStream(encryptedSerializedPbaFilePath, FileAccess.Read))
                {
                    using (Stream outputStream = EnDecryptStreamHelper.Instance.CreateCryptoFlStream(tmpCombinedFile, FileAccess.Write))
                    {

                        Pritatro.Common.Communication.CommonUtil.CopyrightHandler.WriteCopyrightHeader(outputStream);

                        using (Stream finalStream = EnDecryptStreamHelper.Instance.GetZippingAndEncryptingStream(outputStream))
                        {
                            using (BinaryWriter writer = new BinaryWriter(finalStream))
                            {
                                writer.Write(MagicHeader);
                                writer.Write(Version);
                                writer.Write(serializedPbaDataLength);
                                // The PBA bytes are copied straight into finalStream between the
                                // writer's calls. The Int32 length written just before them is the
                                // only marker of where they end and the device-info length begins.
                                innerStream.CopyTo(finalStream);
                                writer.Write((Int32)deviceInfo.Length);
                                writer.Write(deviceInfo);
                            }
                        }
                    }

                }
                // Reads the finished temp file back through the file-level crypto stream on the
                // still-open handle, and returns everything it yields as one array.
                using (Stream finalStream = EnDecryptStreamHelper.Instance.CreateCryptoFlStream(tempStream, true))
                {

                    using (var ms = new MemoryStream())
                    {

                        finalStream.CopyTo(ms);
                        return ms.ToArray();
                    }
                }
            }

        }

        public static byte[] EncodeForDepot(byte[] pbaBytes, DeviceInfo deviceInfo)
        {
            var contractSerializer = new DataContractSerializer(typeof(DeviceInfo));
            using (var ms = new MemoryStream())
            {
                contractSerializer.WriteObject(ms, deviceInfo);

                var deviceInfoBytes = ms.ToArray();

                var finalByteArray = CombineArray(MagicHeaderBytes, Version, BitConverter.GetBytes(pbaBytes.Length), pbaBytes, BitConverter.GetBytes(deviceInfoBytes.Length), deviceInfoBytes);
                return Pritatro.Common.Communication.CommonUtil.CopyrightHandler.AddCopyRightHeader(EnDecryptStreamHelper.Instance.ZipAndEncryptByteArray(finalByteArray));
            }


        }

        public static bool IsPbaPlus_enhanced(byte[] combinedData)
        {
            byte[] dataNoCopyRight = Pritatro.Common.Communication.CommonUtil.CopyrightHandler.RemoveCopyRightHeader(combinedData);
            return IsPbaPlus(EnDecryptStreamHelper.Instance.DecryptAndUnzipByteArray(dataNoCopyRight));
        }

        /// <summary>
        /// Returns a two-element list: the PBA bytes, then the device-info bytes. If the decrypted
        /// body lacks the PBA+ marker, the whole body is returned as the PBA and the device info is
        /// an empty array.
        /// </summary>
        public static List<byte[]> Decode(byte[] combinedData)
        {
            byte[] dataNoCopyRight = Pritatro.Common.Communication.CommonUtil.CopyrightHandler.RemoveCopyRightHeader(combinedData);

            var finalByteArrayCombined = EnDecryptStreamHelper.Instance.DecryptAndUnzipByteArray(dataNoCopyRight);

            if (IsPbaPlus(finalByteArrayCombined))
            {
                // Despite its name, this value is the PBA length stored at offset 8 and sizes the
                // first stream below; pbaArayLength likewise holds the device-info length.
                // Example: a 10-byte PBA and 5-byte device info give offsetPBA 12 and
                // offsetDeviceInfo 12 + 10 + 4 = 26. The value 5 is read at offset 22, and the
                // slices are bytes 12..21 and 26..30.
                var deviceInfoArrayLength = BitConverter.ToInt32(finalByteArrayCombined, MagicHeader.Length + Version.Length);
                var offsetPBA = MagicHeader.Length + Version.Length + sizeof(Int32);
                var offsetDeviceInfo = offsetPBA + deviceInfoArrayLength + sizeof(Int32);
                var pbaArayLength = BitConverter.ToInt32(finalByteArrayCombined, offsetDeviceInfo - sizeof(Int32));
                using (var pbaStream = new MemoryStream(finalByteArrayCombined, offsetPBA, deviceInfoArrayLength))
                using (var deviceInfoStream = new MemoryStream(finalByteArrayCombined, offsetDeviceInfo, pbaArayLength))
                using (BinaryReader reader1 = new BinaryReader(pbaStream))
                using (BinaryReader reader2 = new BinaryReader(deviceInfoStream))
                    return new List<byte[]>(2) { reader1.ReadBytes((int)reader1.BaseStream.Length), reader2.ReadBytes((int)reader2.BaseStream.Length) };
            }
            else
                return new List<byte[]>(2) { finalByteArrayCombined, new byte[0] };
        }

        /// <summary>
        /// Return PBA+ device info.
        /// </summary>
        /// <param name="combinedData"></param>
        /// <returns></returns>
        public static byte[] DecodeDeviceInfo(byte[] combinedData)
        {
            // Reads through the decrypting stream instead of decrypting the whole array, and skips
            // the PBA by moving Position. Returns null when the marker is missing.
            using (Stream innerStream = GetDecodingStream(combinedData))
            using (BinaryReader reader = new BinaryReader(innerStream))
            {
                // ReadChars decodes with the reader's default UTF-8 encoding, matching how
                // BinaryWriter wrote the char array.
                var magicHeader = reader.ReadChars(MagicHeader.Length);
                if (Enumerable.SequenceEqual(magicHeader, MagicHeader))
                {
                    var version = reader.ReadBytes(Version.Length);
                    var pbaLength = reader.ReadInt32();
                    // Skips over the PBA bytes without reading them, so the stream must support
                    // setting Position.
                    innerStream.Position = innerStream.Position + pbaLength;
                    int length = reader.ReadInt32();
                    var deviceInfo = reader.ReadBytes(length);
                    return deviceInfo;
                }
                else
                    return null;
            }
        }

        /// <summary>
        /// The caller owns the returned stream and must dispose it.
        /// </summary>
        public static Stream GetDecodingStream(byte[] combinedData)
        {
            var originalStream = new MemoryStream(combinedData, false);
            using (var reader = new BinaryReader(originalStream, Encoding.UTF8, true))
            {
                Pritatro.Common.Communication.CommonUtil.CopyrightHandler.ReadCopyrightHeader(reader);
            }

            Stream innerStream = new ProxyStream(EnDecryptStreamHelper.Instance.GetDecryptingAndUnzippingStream(originalStream), true);

            return innerStream;
        }

        /// <summary>
        /// Type-name patterns and their paired assembly names, handed to Deserialize in
        /// DeserializeSafely as the accepted set.
        /// </summary>
        private static readonly HashSet<BinarySerializerTypeInfo> _allowedTypes = new HashSet<BinarySerializerTypeInfo>
        {
            new BinarySerializerTypeInfo("Pritatro.Common.Communication.CommonUtil.*", "CommonUtil"),
            new BinarySerializerTypeInfo("Pritatro.Common.Communication.CommonUtil.*", "CommonLib"),
            new BinarySerializerTypeInfo("Pritatro.Common.CustomException.CommonErrorCode", "CommonError"),
            new BinarySerializerTypeInfo("ProcessorType", "CommonLib"),
            new BinarySerializerTypeInfo("System.Guid", "")
        };

        /// <summary>
        /// Shared by SerializeDeviceInfo and DeserializeToDeviceInfo. TypeNameHandling.Objects
        /// writes a $type entry for every object, and type names are resolved through
        /// SecureSerializationBinder.
        /// </summary>
        private static readonly JsonSerializerSettings options = new JsonSerializerSettings
        {
            Formatting = Formatting.Indented,
            TypeNameHandling = TypeNameHandling.Objects,
            TypeNameAssemblyFormatHandling = TypeNameAssemblyFormatHandling.Simple,
            SerializationBinder = new SecureSerializationBinder(),
            PreserveReferencesHandling = PreserveReferencesHandling.None
        };


        /// <summary>
        /// Return pba object for URL capable, device info object for URL not capable.
        /// </summary>
        /// <param name="byteArray"></param>
        /// <returns></returns>
        public static object ByteArrayToObject(byte[] byteArray)
        {
            // Tries the JSON form first and falls back to the binary serializer. If the binary
            // path throws as well, the exception is swallowed and null is returned.
            try
            {
                object deviceInfoOrPba;
                if (!CombineTool.TryParseToDeviceInfo(byteArray, out deviceInfoOrPba))
                {
                    deviceInfoOrPba = DeserializeSafely(byteArray);
                }

                return deviceInfoOrPba;
            }
            catch (Exception)
            {
            }
            return null;
        }

        /// <summary>
        /// Any exception from DeserializeToDeviceInfo becomes a false result with a null out value.
        /// </summary>
        public static bool TryParseToDeviceInfo(byte[] byteArray, out object deviceInfo)
        {
            try
            {
                deviceInfo = DeserializeToDeviceInfo(byteArray);
                return true;
            }
            catch
            {
                deviceInfo = null;
                return false;
            }
        }

        public static object DeserializeToDeviceInfo(byte[] byteArray)
        {
            var str = Encoding.UTF8.GetString(byteArray);
            // Deserializing to object relies on the $type entries; without them Json.NET returns a
            // generic JSON token rather than a typed object.
            return JsonConvert.DeserializeObject<object>(str, options);
        }

        private static object DeserializeSafely(byte[] byteArray)
        {
            // Parses the bytes into a graph first, then materializes objects with _allowedTypes
            // passed as the accepted types.
            BinarySerializer.BinarySerializer serializer = new BinarySerializer.BinarySerializer();
            BinarySerializerGraph graph = serializer.Parse(byteArray);
            return graph.Deserialize(_allowedTypes);
        }

        /// <summary>
        /// Return depot device info, or null if it cannot be read.
        /// </summary>
        /// <param name="deviceInfoByteArray"></param>
        /// <returns></returns>
        public static DeviceInfo DecodeDeviceInfoForDepot(byte[] deviceInfoByteArray)
        {
            // Any failure, including malformed XML or a null array, returns null instead of
            // throwing.
            try
            {

                var serializer = new DataContractSerializer(typeof(DeviceInfo));

                using (MemoryStream ms = new MemoryStream(deviceInfoByteArray))
                {
                    return (DeviceInfo)serializer.ReadObject(ms);
                }
            }
            catch (Exception)
            {
            }
            return null;
        }
        /// <summary>
        /// Buffer.BlockCopy counts bytes, not elements, so offsets and lengths match element counts
        /// only when T is one byte wide, as in every call here.
        /// </summary>
        private static T[] CombineArray<T>(params T[][] arrays)
        {
            // Create resulting buffer of necessary size.
            var rv = new T[arrays.Sum(a => a.Length)];

            // Keep track of current offset while copying.
            int offset = 0;

            foreach (T[] array in arrays) {
                Buffer.BlockCopy(array, 0, rv, offset, array.Length);
                offset += array.Length;
            }
            return rv;
        }

        /// <summary>
        /// Compares the first four bytes with the characters of "PBA+". data must hold at least
        /// four bytes, or the indexer throws.
        /// </summary>
        protected static bool IsPbaPlus(byte[] data)
        {
            bool flag = true;
            for (int index = 0; index <= 3; ++index)
            {
                if ((int)data[index] != (int)MagicHeader[index])
                    flag = false;
            }
            return flag;
        }

        public static byte[] WrapEZC(byte[] pbaData)
        {
            if (IsPbaPlus(pbaData))
            {
                 return Pritatro.Common.Communication.CommonUtil.CopyrightHandler.AddCopyRightHeader(EnDecryptStreamHelper.Instance.ZipAndEncryptByteArray(pbaData));
            }
            return pbaData;
        }

        /// <summary>
        /// Written through BinaryWriter in the stream-based encoders, and compared by IsPbaPlus and
        /// DecodeDeviceInfo.
        /// </summary>
        protected static readonly char[] MagicHeader = "PBA+".ToCharArray();
        /// <summary>
        /// The same marker as raw bytes, used where EncodeForDepot concatenates arrays directly.
        /// </summary>
        protected static readonly byte[] MagicHeaderBytes = Encoding.ASCII.GetBytes("PBA+");
        /// <summary>
        /// Four bytes written as-is after the marker. Readers skip over them by length but do not
        /// check their value.
        /// </summary>
        protected static readonly byte[] Version = new byte[4] { 0, 0, 0, 1 };
    }


}
