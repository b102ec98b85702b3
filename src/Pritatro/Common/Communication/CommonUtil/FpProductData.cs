using System;
using System.Text;

namespace Pritatro.Common.Communication.CommonUtil
{
    /// <summary>
    ///  The fp_header_t structure holds all the information required to define
    ///  the contents of the feature pack file. The feature pack consists
    ///  of several package of data, each of which is preceded by a unique header (fp_pack_t)
    /// </summary>
    [Serializable]
    public class fp_header_t
    {
        /// <summary>
        /// 32-bit word that contains a value such that the sum of all the words in the FP
        /// file will be zero. This is the CRC field of the FP file
        /// 32 bit word
        /// </summary>
        public uint checksum;

        /// <summary>
        /// Revision control field to allow for format revisions
        /// Current version is FP_CURRENT_VERSION
        /// 8 bit word
        /// </summary>
        public byte header_version;

        /// <summary>
        /// The fp_product_platform field references the product platform for
        /// which the feature pack is targeted. Every subsequent packet contained
        /// in the feature pack is targeted for this platform.
        /// The valid values are the FP_PRODUCT_PLATFORM_* #defines.  Use of any other
        /// value will result in the full FP being ignored by the flash programmer.
        /// (thus requiring the use of a literal value to specify other product platforms)
        /// 8 bit word
        /// </summary>
        public byte pack_product_platform;

        /// <summary>
        /// The fp_release_num field specifies the release number of the feature pack.
        /// Valid values are 0 to (BCD) 99.
        /// 8 bit word
        /// </summary>
        public byte pack_release_number;

        /// <summary>
        /// The fp_revision_num field specifies the revision number of the feature pack.
        /// Valid values are 0 to (BCD) 99. 
        /// 8 bit word
        /// </summary>
        public byte pack_revision_number;

        /// <summary>
        /// The fp_sub_rev_num field specifies the revision number of the feature pack.  
        /// Valid values are 0 to (BCD) 99.
        /// 8 bit word
        /// </summary>
        public byte pack_sub_revision_num;

        /// <summary>
        /// The fp_type field specifies the type of feature-pack. 
        /// Valid values: FP_TYPE_DISTRIBUTION_PACK, FP_TYPE_OMBS, or FP_TYPE_CUSTOMER_PACK
        ///               FP_NUMBERED_CATEGORY, or FP_UPDATE_CATEGORY 
        /// 8 bit word
        /// </summary>
        public byte pack_type;

        /// <summary>
        /// The size field holds the enitre length of the FP structure, starting with the first packet
        /// header and ending at the end of the last packet. 
        /// This value should be equal to the length of the EEprom file (+1).
        /// 32 bit word
        /// </summary>
        public uint pack_size;

        /*The size of header of the feature pack*/
        public const uint FP_HEADER_SIZE = 16;

        public void GetHeaderfromRawData(Byte[] raw)
        {
            uint index = 0;
            checksum = ((UInt32)raw[index + 3] << 24 | (UInt32)raw[index + 2] << 16 | (UInt32)raw[index + 1] << 8 | raw[index]);
            index += 4;
            header_version = raw[index];
            pack_product_platform = raw[index + 1];
            pack_release_number = raw[index + 2];
            pack_revision_number = raw[index + 3];
            pack_sub_revision_num = raw[index + 4];
            pack_type = raw[index + 5];
            index += 8;

            pack_size = ((UInt32)raw[index + 3] << 24 | (UInt32)raw[index + 2] << 16 | (UInt32)raw[index + 1] << 8 | raw[index]);
        }

        public fp_header_t() { }

        public fp_header_t(fp_header_t fpHeader)
        {
            this.checksum = fpHeader.checksum;
            this.header_version = fpHeader.header_version;
            this.pack_product_platform = fpHeader.pack_product_platform;
            this.pack_release_number = fpHeader.pack_release_number;
            this.pack_revision_number = fpHeader.pack_revision_number;
            this.pack_sub_revision_num = fpHeader.pack_sub_revision_num;
            this.pack_type = fpHeader.pack_type;
            this.pack_size = fpHeader.pack_size;
        }

        public Byte[] GeneratellpHeaderData()
        {
            Byte[] raw = new Byte[FP_HEADER_SIZE];

            Int32 idx = 0;

            StoreUint32(raw, ref idx, this.checksum);
            StoreByte(raw, ref idx, this.header_version);
            StoreByte(raw, ref idx, this.pack_product_platform);
            StoreByte(raw, ref idx, this.pack_release_number);
            StoreByte(raw, ref idx, this.pack_revision_number);
            StoreByte(raw, ref idx, this.pack_sub_revision_num);
            StoreByte(raw, ref idx, this.pack_type);
            idx += 2;
            StoreUint32(raw, ref idx, this.pack_size);

            return raw;
        }

        private static void StoreByte(Byte[] raw, ref Int32 idx, Byte value)
        {
            raw[idx] = value;
            idx += 1;
        }

        private static void StoreUint32(Byte[] raw, ref Int32 idx, UInt32 value)
        {
            Byte[] tmp = BitConverter.GetBytes(value);
            Array.Copy(tmp, 0, raw, idx, tmp.Length);
            idx += 4;
        }
    }

    /// <summary>
    /// For each FP pack, version information is stored in the FP in
    ///  a data structure (fp_version_t).
    ///  This structure includes the pack type, along with the major masher 
    ///  revision date version number and the full decimal version number.
    /// </summary>
    [Serializable]
    public class fp_version_t : ICloneable
    {
        /// <summary>
        /// The fp_product_platform field references the product platform for
        /// which the feature pack is targeted. Every subsequent packet contained
        /// in the feature pack is targeted for this platform.
        /// The valid values are the FP_PRODUCT_PLATFORM_* #defines.  Use of any other
        /// value will result in the full FP being ignored by the flash programmer.
        /// (thus requiring the use of a literal value to specify other product platforms)
        /// 8 bit word
        /// </summary>
        public byte fp_product_platform { get; set; }

        /// <summary>
        /// The fp_release_num field specifies the release number of the feature pack.
        /// Valid values are 0 to (BCD) 99.
        /// 8 bit word
        /// </summary>
        public byte fp_release_num { get; set; }

        /// <summary>
        /// The fp_revision_num field specifies the revision number of the feature pack.
        /// Valid values are 0 to (BCD) 99. 
        /// 8 bit word
        /// </summary>
        public byte fp_revision_num { get; set; }

        /// <summary>
        /// The fp_sub_rev_num field specifies the revision number of the feature pack.  
        /// Valid values are 0 to (BCD) 99.
        /// 8 bit word
        /// </summary>
        public byte fp_sub_revision_num { get; set; }

        /// <summary>
        /// The fp_type field specifies the type of feature-pack. 
        /// Valid values: FP_TYPE_DISTRIBUTION_PACK, FP_TYPE_OMBS, or FP_TYPE_CUSTOMER_PACK
        ///               FP_NUMBERED_CATEGORY, or FP_UPDATE_CATEGORY 
        /// 8 bit word
        /// </summary>
        public byte pack_type { get; set; }

        public object Clone()
        {
            return new fp_version_t()
            {
                fp_product_platform = this.fp_product_platform,
                fp_release_num = this.fp_release_num,
                fp_revision_num = this.fp_revision_num,
                fp_sub_revision_num = this.fp_sub_revision_num,
                pack_type = this.pack_type
            };
        }

        public void GetDatafromRaw(Byte[] raw, UInt32 index)
        {
            fp_product_platform = raw[index];
            fp_release_num = raw[index + 1];
            fp_revision_num = raw[index + 2];
            fp_sub_revision_num = raw[index + 3];
            pack_type = raw[index + 7];
        }

        /*Related with the device*/
        public const uint FP_VERSION_SIZE = (8);
    }

    /// <summary>
    /// Information about all of the valid packs in the FP is stored in a 
    /// fp_info_t structure.  Included in this structure is the start and the 
    /// end of the feature pack data in FDP and an array that indexes the version
    /// info for all packs stored in the header. The location of this
    /// structure varies from product to product, so it can be determined by examining
    /// the platform-independent header structures.
    /// Two instances of this structure exist in any feature pack.  One is
    /// programmed into the non-FDP part of the non-volatile storage by OMBS, and 
    /// the other is appended to the end of the FP so that the primary FP programmer 
    /// (GP downloader) will use the correct FP version.
    /// </summary>
    [Serializable]
    public class fp_info_t : ICloneable
    {
        /// <summary>
        /// The fp_data_start_addr field specifies the starting byte in the FDP where
        /// the customization pack is stored.
        /// The value will be FFFFh if the customization pack is not in the FDP.
        /// All bytes below this (but in the FDP) are available for XLA.
        /// 32 bit word
        /// </summary>
        public uint pFPStartAdd;

        /// <summary>
        /// The fp_data_end_addr field specified the defined ending byte in the FDP
        /// _at FP creation time_ for customization packs.
        /// This value is not always the physical end of the FDP, since some
        /// products may be programmed as twin-eprom products.
        /// This field is also unused on currently supported products (ASTRO2.0)
        /// 32 bit word
        /// </summary>
        public uint pFPEndAdd;

        /// <summary>
        /// Total number of fp packs, may or may not exits
        /// </summary>
        public fp_version_t[] fp_packs;

        public fp_info_t()
        {
            this.pFPStartAdd = 0;
            this.pFPEndAdd = 0;
            this.fp_packs = new fp_version_t[16];
            for (int i = 0; i < this.fp_packs.Length; i++)
            {
                this.fp_packs[i] = new fp_version_t();
            }
        }

        public object Clone()
        {
            fp_info_t t = new fp_info_t();
            t.pFPStartAdd = this.pFPStartAdd;
            t.pFPEndAdd = this.pFPEndAdd;
            for (int i = 0; i < this.fp_packs.Length; i++)
            {
                t.fp_packs[i] = (fp_version_t)this.fp_packs[i].Clone();
            }
            return t;
        }

        public void GetDatafromRaw(Byte[] raw, uint index)
        {
            this.pFPStartAdd = ((UInt32)raw[index + 3] << 24 | (UInt32)raw[index + 2] << 16 | (UInt32)raw[index + 1] << 8 | raw[index]);
            index += 4;
            this.pFPEndAdd = ((UInt32)raw[index + 3] << 24 | (UInt32)raw[index + 2] << 16 | (UInt32)raw[index + 1] << 8 | raw[index]);
            index += 4;
            for (int i = 0; i < fp_packs.Length; i++)
            {
                fp_packs[i].GetDatafromRaw(raw, index);
                index += fp_version_t.FP_VERSION_SIZE;
            }
        }
    }

    [Serializable]
    public class fp_language_pack_info_t : fp_any_pack_info_t
    {
        /// <summary>
        /// Language ID
        /// Unique ID for each language contained in the FP
        /// </summary>
        public byte language_id;
        /// <summary>
        /// Size of the prompt data, in bytes
        /// </summary>
        public uint size_prompt_data;
        /// <summary>
        /// Size of the decode (huffman code) table, in bytes
        /// </summary>
        public uint size_decode_table;
        /// <summary>
        /// Size of the prompt index (huffman offset) table, in bytes
        /// </summary>
        public uint size_prompt_table;
        /// <summary>
        /// Checksum of the entire language pack
        /// (Does not include this structure, or the FP header that proceeds it)
        /// </summary>
        public uint checksum;

        /// <summary>
        /// Language font ID
        /// Matches the ID (enum) value of the external font which contains this language's glyph set
        /// </summary>
        public uint lang_font_id;
        /*Get the language pack info from the raw data in the eeprom*/
        public void GetDatafromRaw(Byte[] raw, uint i)
        {
            this.language_id = raw[i];
            i += 4;
            this.size_prompt_data = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.size_decode_table = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.size_prompt_table = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.checksum = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.lang_font_id = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
        }

    }

    [Serializable]
    public class fp_font_pack_info_t : fp_any_pack_info_t
    {
        public uint font_id;
        public byte zoom_setting;
        public uint font_height;
        public uint blk_char_width;
        public uint unicode_to_glyph_data_size;
        public uint glyph_data_size;
        public uint lang_font_id;
        public uint device_id;

        public void GetDatafromRaw(Byte[] raw, uint i)
        {

            this.font_id = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.zoom_setting = raw[i];
            i += 4;
            this.font_height = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.blk_char_width = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.unicode_to_glyph_data_size = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.glyph_data_size = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.lang_font_id = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            this.device_id = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
        }
    }

    [Serializable]
    public class fp_lls_pack_info_t : fp_any_pack_info_t
    {
        public const uint FP_LLS_PACK_INFO_SIZE = 24;

        /// <summary>
        /// Primary language to base the Prompt Index Values on
        /// </summary>
        public byte pack_based_language;
        /// <summary>
        /// Size of the prompt data, in bytes
        /// </summary>
        public uint size_prompt_data; // Big Endian
        /// <summary>
        /// Size of the decode (huffman code) table, in bytes
        /// </summary>
        public uint size_decode_table;
        /// <summary>
        /// Size of the prompt index (huffman offset) table, in bytes
        /// </summary>
        public uint size_prompt_table;
        /// <summary>
        /// Size of the irregular prompt string IDs table for the primary language, in bytes
        /// </summary>
        public uint size_prompt_string_ids_table;
        /// <summary>
        /// The size of the reserved space to hold the Language Pack Information tables. 
        /// This space is located at the end of the specialized section which holds the Language Pack Information tables. 
        /// This space is provided to allow for future growth of the tables without having to modify and requalify the programming code to extend the space allocated.
        /// </summary>
        public uint size_of_reserved_space;        


        public fp_lls_pack_info_t() { }

        public fp_lls_pack_info_t(fp_lls_pack_info_t packInfo)
        {
            this.pack_based_language = packInfo.pack_based_language;
            this.size_prompt_data = packInfo.size_prompt_data;
            this.size_decode_table = packInfo.size_decode_table;
            this.size_prompt_table = packInfo.size_prompt_table;
            this.size_prompt_string_ids_table = packInfo.size_prompt_string_ids_table;
            this.size_of_reserved_space = packInfo.size_of_reserved_space;
        }

        public void GetDatafromRaw(Byte[] raw, uint i)
        {
            pack_based_language = raw[i];
            i += 4;
            size_prompt_data = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            size_decode_table = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            size_prompt_table = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            size_prompt_string_ids_table = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
            size_of_reserved_space = ((UInt32)raw[i + 3] << 24 | (UInt32)raw[i + 2] << 16 | (UInt32)raw[i + 1] << 8 | raw[i]);
            i += 4;
        }

        public Byte[] GenerateRawData()
        {
            Byte[] raw = new Byte[24];

            Int32 idx = 0;

            raw[idx] = this.pack_based_language;
            idx += 4;

            StoreUint32(raw, ref idx, this.size_prompt_data);
            StoreUint32(raw, ref idx, this.size_decode_table);
            StoreUint32(raw, ref idx, this.size_prompt_table);
            StoreUint32(raw, ref idx, this.size_prompt_string_ids_table);
            StoreUint32(raw, ref idx, this.size_of_reserved_space);

            return raw;
        }

        private static void StoreUint32(Byte[] raw, ref Int32 idx, UInt32 value)
        {
            Byte[] tmp = BitConverter.GetBytes(value);
            Array.Copy(tmp, 0, raw, idx, tmp.Length);
            idx += 4;
        }

    }

    [Serializable]
    public class fp_any_pack_info_t
    {
        public const uint FP_ANY_PACK_INFO_SIZE = 32;
    }
}
