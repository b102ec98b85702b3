/*
 * Carries one device's software versions, option board, consolette and secure hardware details, a
 * PSK ID and value, and ESN bytes on top of ExtendedDeviceInfo. The base class names this type as
 * a known type, so a data contract serializer can carry it where the base type is declared.
 */
using System;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    [Serializable]
    public class AstroDeviceInfo : ExtendedDeviceInfo
    {
        [DataMember]
        public string UUID { get; set; }

        [DataMember]
        public string TuneVersion { get; set; }

        [DataMember]
        public string PsdtVersion { get; set; }

        [DataMember]
        public string MaceFlashVersion { get; set; }

        [DataMember]
        public string DspVersion { get; set; }

        [DataMember]
        public string BootloaderVersion { get; set; }

        [DataMember]
        public string OptionBoardFlashImageType { get; set; }

        [DataMember]
        public string OptionBoardFlashImageVersion { get; set; }

        [DataMember]
        public string OptionBoardHardwareHostVersion { get; set; }

        [DataMember]
        public string LTEOptionBoardHardwareHostVersion { get; set; }

        /// <summary>
        /// A plain bool that reads false unless it is set.
        /// </summary>
        [DataMember]
        public bool OptionBoardHardwareNotPresentFlag { get; set; } 

        [DataMember]
        public string OptionBoardHardwareType { get; set; }

        [DataMember]
        public string OptionBoardName { get; set; }

        [DataMember]
        public string ConsoletteBoardHardwareHostVersion { get; set; }

        [DataMember]
        public string ConsoletteBoardHardwareType { get; set; }

        [DataMember]
        public string MaceSecureHardwareType { get; set; } 

        [DataMember]
        public string MaceSecureHardwareVersion { get; set; }   
             
        [DataMember]
        public string PskId { get; set; }
        
        [DataMember]
        public string Psk { get; set; }

        /// <summary>
        /// ESN is a field rather than a property. OptionalField lets binary deserialization accept
        /// streams without it, and the field then stays null.
        /// </summary>
        [DataMember]
        [OptionalField]
        public byte[] ESN;
        
        /// <summary>
        /// A data contract deserializer does not run this constructor.
        /// </summary>
        public AstroDeviceInfo() : base()
        {
        }
    }
}
