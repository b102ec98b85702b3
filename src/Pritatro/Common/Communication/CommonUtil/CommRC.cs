using System;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    public enum CommRC
    {
        [EnumMember]
        RD0000_CommSuccess             = 0x0,		/* Communication success */
        [EnumMember]
        RD0001_RH_CommErrGeneric       = 0x1,		/* RH: General failure */ 
        [EnumMember]
        RD0002_RH_CommErrDataSize      = 0x2,		/* RH: Data size mismatch */
        [EnumMember]
        RD0003_RH_CommErrBadImage      = 0x3,		/* RH: bad M68K image */ 
        [EnumMember]
        RD0004_RH_CommErrBadMemMap     = 0x4,		/* RH: bad flash memory map */
        [EnumMember]
        RD0005_RH_CommErrInvalidParameter = 0x5,    /* RH: Invalid Parameters */
        [EnumMember]
        RD0006_RH_CommErrUnknownHWID   = 0x6,       /* RH: Unknown HW ID */
        [EnumMember]
        RD0007_RH_CommErrFlashType     = 0x7,       /* RH: wrong flash memory type */
        [EnumMember]
        RD0008_RH_CommErrOperationMode = 0x8,       /* RH: Wrong operation mode */
        [EnumMember]
        RD0009_RH_CommErrInvalidTEI    = 0x9,       /* RH: Invalid TEI */
        [EnumMember]
        RD0010_RH_CommErrCPUIDMismatch = 0xA,       /* RH: Can't find CPU ID in metadata match current CPUID */
        [EnumMember]
        RD0011_RH_CommErrCannotDetectCPArea = 0xB,  /* RH: Cannot detect CP Area */
        [EnumMember]
        RD0012_RH_CommErrSrecordLoadFailed = 0xC,   /* RH: S19 IO Block load failed */
        [EnumMember]
        RD0013_RH_CommErrModelMisedInMetadata = 0xD,/* RH: Radio calls the High level function with wrong model */
        [EnumMember]
        RD0014_RH_CommErrInvalidCPVersion = 0xE,    /* RH: CP version is invalid */
        [EnumMember]
        RD0015_RH_CommErrByteOrderConflict = 0xF,   /* RH: Byte order conflict */
        [EnumMember]
        RD0015_RH_CommErrReceivedDataLengthGreaterThanExpectedLength = 0x10,   /* Program by Radio: received data length is greater than the expected length */
        [EnumMember]
        RD0016_RH_CommErrInvalidInputAddress    = 0x11, /* BackUp/Restore flash: Address not aligned or out of range */
        [EnumMember]
        RD0017_RH_CommErrNoSpecifyFilePath = 0x12, /* If ajob dto contain file backup or restore detail an not specify the file path the operation will fail */
        [EnumMember]
        RD0018_RH_CommErrIOCanceled = 0x13, /* IO operation is canceled by user */
        [EnumMember]
        RD0019_RH_CommErrInvalidFDTStatus = 0x14,	/* RH: FDT Status is not valid */
        [EnumMember]
        RD0020_RH_CommErrNotSupportedOperation = 0x15, /* Try to do read license plate on sc portable radio, but not supported */
        [EnumMember]
        RD0021_RH_CommErrReadZeroLengthData       = 0x16,	/* Read Zero Length Data from CP */
        [EnumMember]
        RD0022_RH_CommErrUnknownCPUByteOrder           = 0x17,	/* Read Byte Order unknown something wrong from CP/LE/LP */
        [EnumMember]
        RD0023_RH_CommErrInvalidSWFile = 0x18,			/* Is not a valid SW file. Contain a mix and old data file. */
        [EnumMember]
        RD0024_RH_CommErrInvalidHardwareId = 0x19,		/* Mobile/portable mixed SW package. */
        [EnumMember]
        RD0025_RH_PowerOffRadioFailed = 0x1A,			/* Power off radio failed */
        [EnumMember]
        RD0026_RH_CanNotGetRadioModelInfoViaModelType = 0x1B,  /*Radio: Can not get the radio model info because cannot calculate the model type */
        [EnumMember]
        RD0100_PNP_CommErrProcessPnPMsg = 0x1C,	/* LE: General failure */
        [EnumMember]
        RD0200_RH_CommErrInvalidModelTableFile   = 0x1D,	/* LE: Error while reading the model type config file */ 

        /* LP/LE: FDI errors */
        [EnumMember]
        RD4000_FDI_CommErrFDISizeAreaMismatch    = 0x1E,	/* RH: FDI: Size/Area mismatch */
        [EnumMember]
        RD4001_FDI_CommErrFDIBlockSize           = 0x1F,	/* RH: FDI: Wrong size */
        [EnumMember]
        RD4002_FDI_CommErrFDIException           = 0x20,	/* RH: FDI: Unknown XML encoding */
        [EnumMember]
        RD4003_FDI_CommErrFDIMissingBlock        = 0x21,	/* RH: FDI: Missing FDI Mandatory Block */
        [EnumMember]
        RD4004_FDI_CommErrFDIConfig              = 0x22,	/* RH: FDI: Invalid FDI Block Configuration */

        /* LP/LE/RP: FDT errors */
        [EnumMember]
        RD5000_FDT_CommErrFDTNotInit            = 0x23,	/* LE: Master FDT not inited yet */
        [EnumMember]
        RD5001_FDT_CommErrFDTInvalidParameter    = 0x24,	/* LE: Invalid Parameter passed to FDT */
        [EnumMember]
        RD5002_FDT_CommErrCannotReadFDT          = 0x25,	/* LE: Can not read specified FDT unit */
        [EnumMember]
        RD5003_FDT_CommErrCannotWriteFDTUnit     = 0x26,	/* LE: Can not write specified FDT unit */
        [EnumMember]
        RD5004_FDT_CommErrUnknownFDTType         = 0x27,	/* LE: Unknown FDT unit type */

        /* LP/LE/RP: FP errors */
        [EnumMember]
        RD5050_FP_CommErrFPInitError             = 0x28,	/* LE: FPinit error */
        [EnumMember]
        RD5063_FP_HuffmanFail                    = 0x29,    /* Huffman the data image failed */
        [EnumMember]
        RD5064_FP_UnHuffmanFail                  = 0x2A,    /* UnHuffman image failed */
        [EnumMember]
        RD5065_FP_BuildLLPFail                   = 0x2B,    /* Build LLP file failed */
        [EnumMember]
        RD5066_FP_ParseLLPFail                   = 0x2C,    /* Parse LLP file failed */
        [EnumMember]
        RD5070_FP_ERASESLOTFail                  =0x2D,     /* Erase slot failed */
        [EnumMember]
        RD5072_FP_CommErrWriteMandatoryFPFailed  = 0x2E,	/* LE: Write Mandatory Flash pack failed */
        [EnumMember]
        RD5073_FP_CommErrWriteLLPFailed          = 0x2F,	/* LE: Write LLP failed */
        [EnumMember]
        RD5074_FP_DeleteFlashPackFromCathcFailed = 0x30,	/* LE: Delete FP from Cathc failed */
        [EnumMember]
        RD5075_FP_ReleaseIDTypeIsNone            = 0x31,	/* No release id in the codepack */
        [EnumMember]
        RD5076_FP_InvalidCopyRightStringInReleaseID   = 0x32,	/* Invalid copyright info in the release id*/
        [EnumMember]
        RD5078_FP_NoSoftwareVersionInfoInReleaseID    = 0x33,	/* Release ID does not contain sw verson info */

        /* SBEP errors */
        [EnumMember]
        RD1000_PR_CommErrSBEPGeneric             = 0x34,	/* General issue */
        [EnumMember]
        RD1001_PR_CommErrSBEPBadWriteReply       = 0x35,	/* Bad write reply */
        [EnumMember]
        RD1002_PR_CommErrSBEPCannotOpenPipe      = 0x36,	/* Unable to open pipe */ 
        [EnumMember]
        RD1003_PR_CommErrSBEPInsufficientBuffer  = 0x37,	/* Insufficient buffer */
        [EnumMember]
        RD1004_PR_CommErrSBEPMSGCheckSumError    = 0x38,	/* Message checksum error */
        [EnumMember]
        RD1005_PR_CommErrSBEPMSGWrongFormat      = 0x39,	/* Wrong message format */
        [EnumMember]
        RD1006_PR_CommErrSBEPNack                = 0x3A,	/* Received NAK */
        [EnumMember]
        RD1007_PR_CommErrSBEPNoAcknowledge       = 0x3B,	/* No acknowledgment encountered */
        [EnumMember]
        RD1008_PR_CommErrSBEPReadCommError       = 0x3C,	/* Communication error noticed when reading */
        [EnumMember]
        RD1009_PR_CommErrSBEPReadTimeOut         = 0x3D,	/* Expected acknowledgement timeout */
        [EnumMember]
        RD1010_PR_CommErrSBEPReceiveMessageError = 0x3E,	/* Error while receiving message */
        [EnumMember]
        RD1011_PR_CommErrSBEPSendMessageError    = 0x3F,	/* Error while sending message */
        [EnumMember]
        RD1012_PR_CommErrSBEPTimeOut             = 0x40,	/* Expected message TimeOut */
        [EnumMember]
        RD1013_PR_CommErrSBEPUndefinedWriteReply = 0x41,	/* Bad reply */
        [EnumMember]
        RD1014_PR_CommErrSBEPUnknownReply        = 0x42,	/* Unknown reply */
        [EnumMember]
        RD1015_PR_CommErrSBEPUnsupportReply      = 0x43,	/* Reply unsupported */
        [EnumMember]
        RD1016_PR_CommErrSBEPUnsupportedType     = 0x44,	/* Unsupported type */
        [EnumMember]
        RD1017_PR_CommErrSBEPWriteCommError      = 0x45,	/* Conmunication error noticed when writing */
        [EnumMember]
        RD1018_PR_CommErrSBEPWriteNack           = 0x46,	/* Error, NAK received from GCAP */
        [EnumMember]
        RD1019_PR_CommErrSBEPWriteNoAcknowledge  = 0x47,	/* Error, ACK not received from GCAP */
        [EnumMember]
        RD1020_PR_CommErrSBEPWriteTimeOut        = 0x48,	/* Reached timeout while writing */
        [EnumMember]
        RD1021_PR_CommErrSBEPWrongParameter      = 0x49,	/* Wrong paramter */
        [EnumMember]
        RD1022_PR_CommErrSBEPNoneCommPipe        = 0x4A,	/* No open pipe */
        [EnumMember]
        RD1023_PR_CommErrSBEPACK           = 0x4B,	/* Received ACK */

        /* RP message errors */
        [EnumMember]
        RD1024_PR_CommErrRPMsgWrongFormat        = 0x4C,	/* Data received wrong */
        [EnumMember]
        RD1025_PR_CommErrRPWrongParameter        = 0x4D,	/* Bad input parameter */
        [EnumMember]
        RD1026_PR_CommErrRPWriteCommError        = 0x4E,	/* Writing message... */
        [EnumMember]
        RD1027_PR_CommErrRPWriteTimeout          = 0x4F,	/* Timeout... */
        [EnumMember]
        RD1028_PR_CommErrRPReadCommError         = 0x50,	/* error reading message... */
        [EnumMember]
        RD1029_PR_CommErrRPReadTimeout           = 0x51,	/* Timeout... */
        [EnumMember]
        RD1030_PR_CommErrRPNoneCommPipe          = 0x52,	/* No comm... */
        [EnumMember]
        RD1031_PR_CommErrRPMsgRejected           = 0x53,	/* RP rejected... */
        [EnumMember]
        RD1032_PR_CommErrRPRejectBadBattery      = 0x54,	/* Battery voltage too low... */
        [EnumMember]
        RD1033_PR_CommErrRPRejectRPEmergency     = 0x55,	/* RP in emergency */
        [EnumMember]
        RD1034_PR_CommErrRPInvalidID             = 0x56,	/* ID struct... */
        [EnumMember]
        RD1035_PR_CommErrRPReceiveMsgError       = 0x57,	/* Error receiving message */
        [EnumMember]
        RD1036_PR_CommErrRPInvalidIDFormat       = 0x58,	/* Bad id format */
        [EnumMember]
        RD1037_PR_CommErrRPInvalidMode           = 0x59,	/* Wrong mode */
        [EnumMember]
        RD1038_PR_CommErrRPUnsupportedProtocol   = 0x5A,
        [EnumMember]
        RD1039_PR_CommErrSbepNotEnoughLengthToParseOpcode = 0x5B,	/* Not enough length to parse the two character of opcode*/
        [EnumMember]
        RD1040_PR_CommErrSbepReceivedUnexpectedIndication = 0x5C,	/* Not supported for ReceivedUnexpectedIndication */

        /* PR AT errors */
        [EnumMember]
        RD1041_PR_CommErrATDeviceIsBusy          = 0x5D,	/* Deivce is busy */
        [EnumMember]
        RD1042_PR_CommErrATGeneralError          = 0x5E,	/* General error */
        [EnumMember]
        RD1043_PR_CommErrATNoCommunicationPipe   = 0x5F,	/* No communcation pipe */ 
        [EnumMember]
        RD1044_PR_CommErrATReadTimeout           = 0x60,	/* Reading message timeout */
        [EnumMember]
        RD1045_PR_CommErrATReceiveMessageError   = 0x61,	/* Receive message with error */
        [EnumMember]
        RD1046_PR_CommErrATWriteDataError        = 0x62,	/* Write message with error */
        [EnumMember]
        RD1047_PR_CommErrATWriteDataTimeout      = 0x63,	/* Write message timeout */
        [EnumMember]
        RD1048_PR_CommErrATInvalidInputParameters = 0x64,	/* Problem with parameter used */
        [EnumMember]
        RD1049_PR_CommErrATInvalidReply          = 0x65,	/* Not valid reply*/
        [EnumMember]
        RD1050_PR_CommErrATOperationNotAllowed   = 0x66,	/* Operation not alloweed */
        [EnumMember]
        RD1051_PR_CommErrATLowBattery            = 0x67,	/* Low battery */ 
        [EnumMember]
        RD1052_PR_CommErrATMsInEmergency         = 0x68,	/* Emergency */
        [EnumMember]
        RD1053_PR_CommErrATAccessCodeNeedChange  = 0x69,	/* Acces code needs change */
        [EnumMember]
        RD1054_PR_CommErrATWrongPassword         = 0x6A,	/* Wrong password */ 
        [EnumMember]
        RD1055_PR_CommErrATChargerNotConnected   = 0x6B,	/* Charging not connected */

        /* Frodo RP errors */
        [EnumMember]
        RD6001_RH_CommErrFailedToResetDataBoxRadio = 0x6C,	/* Failed to reset radio inside frodo databox */

        /* Mass Storage errors */
        [EnumMember]
        RD6002_MS_CommErrTargetFolderNotExist    = 0x6D,	/* (Request) device rooted folder not exist */
        [EnumMember]
        RD6003_MS_CommErrFileOperationError      = 0x6E,	/* Some kind of file operation error */
        [EnumMember]
        RD6004_MS_CommErrSizeLargerThanExpected  = 0x6F,	/* Requested data size larger than expectation */
        [EnumMember]
        RD6005_MS_CommErrSourceFileNotExist      = 0x70,	/* (Request) device rooted source file not exist */
        [EnumMember]
        RD6006_MS_CommErrSwitchModeFail          = 0x71,	/* Device switch mode fail */
        [EnumMember]
        RD6007_MS_CommErrNotEnoughSpaceForPush   = 0x72,	/* No enough space on device when pushing file */

        /* S19 Module errors */
        [EnumMember]
        RD7001_S19_CommErrInvalidS19Header       = 0x73,	/* Invalid S19 header */
        [EnumMember]
        RD7002_S19_CommErrUnsupportedS19FileType = 0x74,	/* Unsupported S19 file type */
        [EnumMember]
        RD7003_S19_CommErrInvalidS19Format       = 0x75,	/* Invalid S19 format */
        [EnumMember]
        RD7004_S19_CommErrFailedToValidateAddress = 0x76,	/* Failed to validate address */

        /* Nand Module errors */
        [EnumMember]
        RD8001_NAND_CommErrConvertS19ToImage     = 0x77,	/* NAND Module convert S19 to image failed*/
        [EnumMember]
        RD8002_NAND_CommErrLoadFromImage         = 0x78, /* NAND Load from Image failed*/
        [EnumMember]
        RD8003_NAND_ExportToS19File              = 0x79, /* NAND Export to S19 File failed*/

        /* General Support errors */
        [EnumMember]
        RD9001_GeneralOperation_CommErrInvalidOperationCode = 0x7A, //Invalid operation code from application side
        /* LE: Language Errors*/
        [EnumMember]
        RE0001_LANGUAGE_LPValidFail              = 0x7B,	/* LE: Lang Packs was invalid */
        [EnumMember]
        RD9001_AUTHEN_Failed                     = 0x7C, /*RP: Authentication failed*/
        /*Flash region operation module*/
        [EnumMember]
        RF0001_FlashRegionOperation_FaiedToReadRegion = 0x7D,
        [EnumMember]
        RF0002_FlashRegionOperation_FailedToConvertImageToFile = 0x7E,
        [EnumMember]
        RF0003_FlashRegionOperation_CanNotFindImageBackupFile = 0x7F,
        [EnumMember]
        RF0004_FlashRegionOperation_FailedToLoadImageFromBackupFile = 0x80,
        [EnumMember]
        RF0005_FlashRegionOperation_FailedToConstructSRecordFromImage = 0x81,
        [EnumMember]
        RF0006_FlashRegionOperation_InvalidBackupFileFormat = 0x82,
        [EnumMember]
        RF0007_FlashRegionOperation_DatalightUpgradeFailed = 0x83,

        [EnumMember]
        RG0001_CommMetadataNoRecordOfFPSupport = 0x84,	/* LP/LE: Datalight FP Error */
    }
}
