/*
 * Loads an ACXmlPlans table from a file path. The public method checks that the file exists, then
 * deserializes it. If the file is missing or deserialization yields null, it shows a message and
 * returns null.
 */
namespace Pelrazo.Classes
{
    using System.IO;
    using System.Xml;
    using System.Xml.Serialization;

    public class ACXmlReader
    {
        public ACXmlReader()
        {
        }

        public ACXmlPlans IsValidXMLAvailableGetXmlPlans(string xmlPathFile)
        {
            if (!File.Exists(xmlPathFile))
            {
                ACHelper.ShowMessageExclamation("File '" + xmlPathFile + "' does not exist!");
                return null;
            }

            ACXmlPlans vAcXmlPlans = DeserializeFromXml(xmlPathFile);

            if (vAcXmlPlans == null)
            {
                ACHelper.ShowMessageInformation("There is some error in the xml file!");
                return null;
            }

            return vAcXmlPlans;
        }

        private ACXmlPlans DeserializeFromXml(string sPathToXmlFile)
        {
            ACXmlPlans vAcXmlPlans = new ACXmlPlans();

            XmlReaderSettings vXmlReaderSettings = new XmlReaderSettings();
            // DTDs are skipped, and with no resolver no external resources are fetched while the
            // file is read.
            vXmlReaderSettings.DtdProcessing = DtdProcessing.Ignore;
            vXmlReaderSettings.XmlResolver = null;

            using (FileStream vFileStream = new FileStream(sPathToXmlFile, FileMode.Open, FileAccess.Read))
            using (XmlReader vXmlReader = XmlReader.Create(vFileStream, vXmlReaderSettings))
            {
                // Parsing errors surface as exceptions from Deserialize and leave both using
                // blocks, which disposes the stream and the reader on the way out.
                XmlSerializer vXmlSerializer = new XmlSerializer(typeof(ACXmlPlans));
                vAcXmlPlans = (ACXmlPlans)vXmlSerializer.Deserialize(vXmlReader);
                vFileStream.Close();
            }

            return vAcXmlPlans;
        }
    }
}
