/*
 * Reports the controller and wireline FPGA states, their alternative, factory and active version
 * strings, and whether the wireline part is available.
 */
using System;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    //This use to contains all fpga information, complete fpga info to the brim and return it into fpgaService module
    [DataContract]
    [Serializable]
    public class FpgaInfo
    {
        [DataMember]
        public FPGAStatus FPGAControllerStatus { get; set; }

        [DataMember]
        public FPGAStatus FPGAWirelineStatus { get; set; }

        /// <summary>
        /// These are plain settable properties. Nothing here keeps the wireline fields consistent
        /// with this flag.
        /// </summary>
        [DataMember]
        public bool IsWirelineAvailable { get; set; }

        [DataMember]
        public String FPGAControllerAlternativeVersion { get; set; }

        [DataMember]
        public String FPGAControllerFactoryVersion { get; set; }

        [DataMember]
        public String FPGAControllerActiveVersion { get; set; }

        [DataMember]
        public String FPGAWirelineAlternativeVersion { get; set; }

        [DataMember]
        public String FPGAWirelineFactoryVersion { get; set; }

        [DataMember]
        public String FPGAWirelineActiveVersion { get; set; }
    }
}
