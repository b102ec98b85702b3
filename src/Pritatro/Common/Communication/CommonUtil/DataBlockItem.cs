/*
 * Describes one tagged data block by partition, block type, block ID, offset and length, with
 * optional content bytes. XmlSerializer writes it as element D with one-letter attributes.
 */
using System;
using System.Xml.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [Serializable]
    [XmlType("D")]
    public class DataBlockItem
    {
        [XmlAttribute("T")]
        public string TagName { get; set; }

        [XmlAttribute("P")]
        public byte PartitionID { get; set; }

        [XmlAttribute("BT")]
        public ushort BlockType { get; set; }

        [XmlAttribute("BI")]
        public ushort BlockID { get; set; }

        [XmlAttribute("O")]
        public int Offset { get; set; }

        [XmlAttribute("L")]
        public int Length { get; set; }

        /// <summary>
        /// Neither value constructor sets this, so it stays null. XmlSerializer writes a byte array
        /// as base64 text.
        /// </summary>
        [XmlElement("C")]
        public byte[] Content { get; set; }

        /// <summary>
        /// XmlSerializer needs this parameterless constructor. TagName starts as an empty string
        /// rather than null.
        /// </summary>
        public DataBlockItem()
        {
            this.TagName = String.Empty;
            this.PartitionID = 0;
            this.BlockType = 0;
            this.BlockID = 0;
            this.Offset = 0;
            this.Length = 0;
            this.Content = null;
        }

        public DataBlockItem(string tag, Byte partitionID, ushort blockType, ushort blockID, int offset, int length)
        {
            this.TagName = tag;
            this.PartitionID = partitionID;
            this.BlockType = blockType;
            this.BlockID = blockID;
            this.Offset = offset;
            this.Length = length;
            this.Content = null;
        }

        /// <summary>
        /// Shares the Content array with the source instead of copying it, so byte changes show in
        /// both. A null argument throws NullReferenceException.
        /// </summary>
        public DataBlockItem(DataBlockItem field)
        {
            this.TagName = field.TagName;
            this.PartitionID = field.PartitionID;
            this.BlockType = field.BlockType;
            this.BlockID = field.BlockID;
            this.Offset = field.Offset;
            this.Length = field.Length;
            this.Content = field.Content;
        }
    }
}
