/*
 * Writes a list of report fields to a stream as XML and reads it back through the report
 * serializer. Serialize(Stream) writes this holder under a "Root" element without embedding
 * subreports or images. Deserialize(Stream) first resets Fields to an empty list. It then passes
 * the root's first child to the serializer, which calls back into the explicit IC1Serializable
 * members to fill that list.
 */
using C1.Win.C1Document.Serialization;
using C1.Win.FlexReport.Serialization;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace C1.Win.FlexReport
{
    /// <summary>
    /// Provides a holder class for serializing/deserializing collections of report fields.
    /// </summary>
    public class FieldsHolder : IC1Serializable
    {
        public List<FieldBase> Fields{get;set;}

        #region Serialize, Deserialize
        /// <summary>
        /// Serializes report fields to stream.
        /// </summary>
        /// <param name="stream"></param>
        public void Serialize(Stream stream)
        {
            XmlTextWriter writer = new XmlTextWriter(stream, Encoding.UTF8);
            C1ReportSerializer serializer = new C1ReportSerializer();
            serializer.EmbedSubReports = false;
            serializer.EmbedImages = false;
            serializer.Serialize(writer, this, "Root");
            // Closing the XmlTextWriter flushes the XML and also closes the stream that was passed
            // in.
            writer.Close();
        }
        /// <summary>
        /// Deserializes report fields from stream.
        /// </summary>
        /// <param name="stream"></param>
        public void Deserialize(Stream stream)
        {
            // ReadCollection is given this list to fill, so it must exist before the serializer
            // runs.
            Fields = new List<FieldBase>();
            XDocumentWrapper doc = XDocumentWrapper.FromStream(stream);
            C1ReportSerializer serializer = new C1ReportSerializer();
            serializer.Deserialize(doc.Root.GetFirstChild(), this);
        }
        #endregion

        #region IC1Serialiazable Members
        void IC1Serializable.Serialize(C1.Win.C1Document.Serialization.C1WriterBase writer)
        {
            writer.WriteCollection("Fields", Fields, false,false,false, true);
        }
        void IC1Serializable.Deserialize(C1.Win.C1Document.Serialization.C1ReaderBase reader)
        {
            // When no property is read, Fields stays the empty list created by
            // Deserialize(Stream).
            if (!reader.ReadProp()) return;
            reader.ReadCollection(Fields);
        }
        void IC1Serializable.ReadProp(C1.Win.C1Document.Serialization.C1ReaderBase reader)
        {
        }
        #endregion
    }
}
