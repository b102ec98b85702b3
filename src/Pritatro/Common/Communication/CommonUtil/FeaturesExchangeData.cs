using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml.Serialization;
using System.Runtime.Serialization;

namespace Pritatro.Common.Communication.CommonUtil
{
    [Serializable]
    [DataContract]
    [XmlType("F")]
    public class FeaturesExchangeData
    {
        [DataMember]
        [XmlElement("X")]
        public List<DataBlockItem> XmlBufferInput { get; set; }

        [DataMember]
        [XmlElement("I")]
        public List<Byte[]> FeatureCodeIDs { get; set; }

        [DataMember]
        [XmlElement("N")]
        public List<Int32> FeatureNames { get; set; }


        /// <summary>
        /// The lists start empty rather than null, so callers can add to them right away.
        /// </summary>
        public FeaturesExchangeData()
        {
            XmlBufferInput = new List<DataBlockItem>();
            FeatureCodeIDs = new List<Byte[]>();
            FeatureNames = new List<Int32>();

        }
        public string SerializeToXml()
        {
            // The serializer is built from the runtime type, while DeserializeFromXml is bound to
            // this class directly.
            XmlSerializer serializer = new XmlSerializer(this.GetType());
            string xmlOutPut;
            // The invariant culture keeps the output the same on every machine. StringWriter
            // reports UTF-16, so the XML declaration names utf-16.
            using (StringWriter writer = new StringWriter(CultureInfo.InvariantCulture))
            {
                serializer.Serialize(writer, this);
                xmlOutPut = writer.ToString();
                return xmlOutPut;
            }
        }

        public static FeaturesExchangeData DeserializeFromXml(string xmlInput)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(FeaturesExchangeData));
            using (StringReader reader = new StringReader(xmlInput))
            {
                // Malformed XML makes Deserialize throw InvalidOperationException. A null input
                // throws earlier, from the StringReader constructor.
                return ((FeaturesExchangeData)serializer.Deserialize(reader));
            }
        }
    }
}
