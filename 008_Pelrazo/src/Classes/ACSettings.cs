/*
 * Keeps the add-in's settings, a parameters XML path and two addresses, in one lazily created
 * shared instance loaded from an XML file in the executing assembly's folder. The first read of
 * Instance builds the object and copies in whatever the file holds. SaveSettingsToXml writes the
 * current values back to the same file and overwrites it.
 */
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Reflection;

namespace Pelrazo.Classes
{
    public class ACSettings
    {
       #region Constants
        const string kXmlFile = "Fi2XmlRevit_Settings.xml";
        #endregion

        #region Members
        static ACSettings _Instance = null;
        #endregion

        #region Properties
        string _PelrazoParametersXmlPathFile;
        public string PelrazoParametersXmlPathFile
        {
            get { return _PelrazoParametersXmlPathFile; }
            set { _PelrazoParametersXmlPathFile = value; }
        }

        // Addresses of the licence server and of the client-address lookup; empty means the
        // licence manager's own addresses.
        public string LicenseServerAddress { get; set; } = "";
        public string IpAddressLookupAddress { get; set; } = "";
        #endregion

        #region Constructors
        /// <summary>
        /// The file is not read again after the first access, so later changes on disk are seen
        /// only after an explicit InitializeSettingsFromXml call or in a new process.
        /// </summary>
        public static ACSettings Instance
        {
            get
            {
                if (_Instance == null)
                {
                    _Instance = new ACSettings();
                    _Instance.InitializeSettingsFromXml();
                }

                return _Instance;
            }
        }

        /// <summary>
        /// XmlSerializer needs this public parameterless constructor; it does not touch Instance,
        /// so deserializing cannot start another load.
        /// </summary>
        public ACSettings()
        {
            PelrazoParametersXmlPathFile = "";
        }
        #endregion

        #region Methods
        /// <summary>
        /// Copies each serialized property from the loaded object; a property added to the class
        /// must be copied here too, or it is read and then discarded.
        /// </summary>
        void InitializeSettings(ACSettings pSettings)
        {
            PelrazoParametersXmlPathFile = pSettings.PelrazoParametersXmlPathFile;
            LicenseServerAddress = pSettings.LicenseServerAddress;
            IpAddressLookupAddress = pSettings.IpAddressLookupAddress;
        }
        #endregion

        #region XML Serialization and Deserialization
        public void InitializeSettingsFromXml()
        {
            string xmlPathFile = GetXmlPathFile();
            // With no file, the defaults stay: an empty XML path and empty addresses.
            if (File.Exists(xmlPathFile))
            {
                ACSettings obj = DeserializeFromXml(xmlPathFile);
                InitializeSettings(obj);
            }
        }

        public void SaveSettingsToXml()
        {
            string xmlPathFile = GetXmlPathFile();
            SerializeToXML(this, xmlPathFile);
        }

        void SerializeToXML(ACSettings pSettings, string xmlPathFile)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(ACSettings));
            using (TextWriter textWriter = new StreamWriter(xmlPathFile))
            {
                serializer.Serialize(textWriter, pSettings);
                textWriter.Close();
            }
        }

        ACSettings DeserializeFromXml(string xmlPathFile)
        {
            ACSettings obj = new ACSettings();
            using (FileStream fs = new FileStream(xmlPathFile, FileMode.Open, FileAccess.Read))
            {
                XmlSerializer serializer = new XmlSerializer(typeof(ACSettings));
                // Documents containing a DTD are rejected, and no external resources are resolved
                // while reading.
                XmlReaderSettings readerSettings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
                using (XmlReader reader = XmlReader.Create(fs, readerSettings))
                {
                    obj = (ACSettings)serializer.Deserialize(reader);
                }
                fs.Close();
            }

            return obj;
        }

        string GetXmlPathFile()
        {
            return GetDllPath() + Path.DirectorySeparatorChar + kXmlFile;
        }

        string GetDllPath()
        {
            return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        }
        #endregion
    }
}
