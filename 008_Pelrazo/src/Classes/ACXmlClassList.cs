/*
 * Describes an XML file for XmlSerializer: the root element is document, with metadata,
 * fi2referencelist and validationlist children. Each constructor creates its child objects, so a
 * newly built ACXmlClassList serializes with every child element present even before any values
 * are set. String properties left null are left out of the written XML.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelrazo.Classes
{
    /// <summary>
    /// Class for AcXmlClassList
    /// </summary>
    [Serializable]
    [XmlRoot("document")]
    public class ACXmlClassList
    {
        private ACXmlMetadata metadata;
        private ACXmlFi2referencelist fi2referencelist;
        private ACXMLValidationlist validationList;

        /// <summary>
        /// XmlSerializer needs a public parameterless constructor. It calls this one when reading,
        /// then assigns any child elements found in the file over these defaults.
        /// </summary>
        public ACXmlClassList()
        {

            this.Metadata = new ACXmlMetadata();
            this.Fi2referencelist = new ACXmlFi2referencelist();
            this.Validationlist = new ACXMLValidationlist();
        }

        [XmlElement("metadata")]
        public ACXmlMetadata Metadata
        {
            get { return metadata; }
            set { metadata = value; }
        }

        [XmlElement("fi2referencelist")]
        public ACXmlFi2referencelist Fi2referencelist
        {
            get { return fi2referencelist; }
            set { fi2referencelist = value; }
        }

        [XmlElement("validationlist")]
        public ACXMLValidationlist Validationlist
        {
            get { return validationList; }
            set { validationList = value; }
        }

    }

    /// <summary>
    /// Holds the metadata element. Version and Date are plain strings, so their text is read and
    /// written without parsing.
    /// </summary>
    public class ACXmlMetadata
    {
        private string identity;
        private string description;
        private string version;
        private string date;
        private ACXmlAuthor author;

        public ACXmlMetadata()
        {
            Author = new ACXmlAuthor();
        }

        [XmlElement("identity")]
        public string Identity
        {
            get { return identity; }
            set { identity = value; }
        }

        [XmlElement("description")]
        public string Description
        {
            get { return description; }
            set { description = value; }
        }

        [XmlElement("version")]
        public string Version
        {
            get { return version; }
            set { version = value; }
        }

        [XmlElement("date")]
        public string Date
        {
            get { return date; }
            set { date = value; }
        }

        [XmlElement("author")]
        public ACXmlAuthor Author
        {
            get { return author; }
            set { author = value; }
        }
    }

    public class ACXmlAuthor
    {
        private string name;
        private string company;

        /// <summary>
        /// These element names start with a capital letter, and XML names are case sensitive, so
        /// lowercase name or company elements would not bind here.
        /// </summary>
        [XmlElement("Name")]
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        [XmlElement("Company")]
        public string Company
        {
            get { return company; }
            set { company = value; }
        }
    }

    /// <summary>
    /// This class has no members, so it is written as an empty fi2referencelist element and any
    /// content inside that element is ignored when reading.
    /// </summary>
    public class ACXmlFi2referencelist
    {

    }

    public class ACXMLValidationlist
    {
        private string listvalue;
        private List<ACXmlListItem> listitemlist;

        public ACXMLValidationlist()
        {
            ListItemList = new List<ACXmlListItem>();
        }

        [XmlElement("list-value")]
        public string ListValue
        {
            get { return listvalue; }
            set { listvalue = value; }
        }

        /// <summary>
        /// XmlElement on a list writes each item as its own list-item element directly inside
        /// validationlist, with no wrapping element around them.
        /// </summary>
        [XmlElement("list-item")]
        public List<ACXmlListItem> ListItemList
        {
            get { return listitemlist; }
            set { listitemlist = value; }
        }
    }

}
