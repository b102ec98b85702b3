using System;
using System.Net.NetworkInformation;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using Pritatro.Common.Communication.VCOM;
using Pritatro.Common.Communication.Utility;
using Pritatro.Common.Communication.CommonUtil;
using Pritatro.Common.Communication.DataSourceAdapter;


namespace Pritatro.Common.Communication.CommonUtil
{
    [Serializable]
    [DataContract]
    public class PCRDeviceInfo : ExtendedDeviceInfo
    {
        [DataMember, OptionalField]
        public bool IsDTPEnabled;              //Whether dtp is enabled to receive the temperature current
                                               //from RP.
        [DataMember, OptionalField]
        public string PhysicalSerialNumber;    //This field is reserved for OIP.
        [DataMember, OptionalField]
        public string BrickTXSerialNumber;     //Brick TX serial number
        [DataMember, OptionalField]
        public string BrickRXSerialNumber;     //Brick RX serial number
        [DataMember, OptionalField]
        public RRPWorkMode DeviceWorkMode;     //Brick work mode

        [DataMember, OptionalField]
        public byte SMADate;  //SMA Date
        [DataMember, OptionalField]
        public byte WarrantyDate;  //Warranty Date
        [DataMember, OptionalField]
        public string ElectronicSerialNumber; //The esn of the radio
        [DataMember, OptionalField]
        public string IMEI2;
        [DataMember, OptionalField]
        public string BluetoothMacAddress;
        [DataMember, OptionalField]
        public string ApWifiMacAddress;
        [DataMember]
        public string UUID
        {
            get;
            set;
        }
        [DataMember]
        public bool Is32MPlatform
        {
            get;
            set;
        }
        [DataMember]
        public string BootloaderVersion
        {
            get;
            set;
        }
        [DataMember]
        public string L3BootloaderVersion
        {
            get;
            set;
        }
        [DataMember]
        public string ConfigurationVersion
        {
            get;
            set;
        }
        [DataMember]
        public string KernelVersion
        {
            get;
            set;
        }
        [DataMember]
        public string MacAddress
        {
            get;
            set;
        }
        [DataMember]
        public string MacAddressPort1
        {
            get;
            set;
        }
        [DataMember]
        public string MacAddressPort2
        {
            get;
            set;
        }

        /// <summary>
        /// Mac address of WIFI Port1
        /// </summary>
        [DataMember]
        public string MacAddressWIFIPort1
        {
            get;
            set;
        }
        /// <summary>
        /// Mac address of WIFI Port2
        /// </summary>
        [DataMember]
        public string MacAddressWIFIPort2
        {
            get;
            set;
        }

        [DataMember]
        public string PsdtVersion
        {
            get;
            set;
        }
        [DataMember]
        public int AvailableLPSpace
        {
            get;
            set;
        }
        [DataMember]
        public int AvailableMemory
        {
            get;
            set;
        }
        [DataMember]
        public byte Region
        {
            get;
            set;
        }
        [DataMember]
        public FpgaInfo FpgaInfo
        {
            get;
            set;
        }
        [DataMember]
        public bool IsDualBoard
        {
            get;
            set;
        }
        //The serial number of the remote side of the dual board, valid only when IsDualBoard = true;
        [DataMember]
        public string RemoteSerialNumber
        {
            get;
            set;
        }
        /// <summary>
        /// Indicate the master radio of dual board, valid only when IsDualBoard = true
        /// </summary>
        [DataMember]
        public bool Master
        {
            get;
            set;
        }

        /// <summary>
        /// Indicates if the password of the Laptop Programming is set and if the current programmer 
        /// is authorized to reset the password
        /// </summary>
        [DataMember]
        public PasswordStatus PasswordStatus
        {
            get;
            set;
        }

        [DataMember]
        public bool RadioOobState
        {
            get;
            set;
        }
       

        [DataMember]
        public string LastSetJobUuid
        {
            get;
            set;
        }

        // dsp field is added to support new property DSP_Usage
        [DataMember, OptionalField]
        public bool IsDSPEnabled = true;

        [DataMember, OptionalField]
        public string VoterID = string.Empty;

        [DataMember, OptionalField]
        public string FreqTypeOfAndros = string.Empty;


        [DataMember]
        public string BpFirmwareVersion
        {
            get;
            set;
        }
        
        // Cloud ready field is to set Cloud's support by calling CLL.
        [DataMember ,OptionalField]
        private bool isCLLCapable = false;
        public bool IsCLLCapable
        {
            get
            {
                return isCLLCapable;
            }
            set
            {
                isCLLCapable = value;
            }
        }
    }
}
