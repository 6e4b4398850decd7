/*
 * Holds the reader, writer and namespace details for one package part. Attach moves the reader to
 * the root element so its NamespaceURI can be read. CopyTo copies the temporary file, namespace
 * and strict flag, but not the reader or writer.
 */
namespace JalvoRia.Xlsx
{
    using JalvoRia.VBReport;
    using System.Xml;

    class XlsxXml
    {
        internal TemporaryFile temporaryFile;

        internal XmlReader reader;
        internal XmlWriter  writer;
        internal string namespaceURI;
        internal bool isStrict;

        public XlsxXml()
        {
        }

        /// <summary>
        /// Does nothing without a reader. Otherwise it stops on the first element node, or at end
        /// of input if there is none, and leaves the reader there for later parsing.
        /// </summary>
        internal void Attach()
        {
            if (reader == null)
            {
                return;
            }
            while (reader.Read())
            {
                if (reader.NodeType == XmlNodeType.Element)
                {
                    break;
                }
            }
        }

        internal void CopyTo(ref XlsxXml s)
        {
            s.temporaryFile = temporaryFile;
            s.namespaceURI = namespaceURI;
            s.isStrict = isStrict;
        }
    }
}
