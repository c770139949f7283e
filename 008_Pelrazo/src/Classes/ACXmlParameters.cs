/*
 * Root of a parameters XML file, holding one ACXmlParameter per Parameter element. The constructor
 * makes the list non-null, so callers can read Count.
 */
namespace Pelrazo.Classes {
    using System;
    using System.Collections.Generic;
    using System.Xml.Serialization;

    [Serializable]
    [XmlRoot("Pelrazo_Parameters")]
    public class ACXmlParameters {
        [XmlElement("Parameter")]
        public List<ACXmlParameter> XmlParametersList;

        public ACXmlParameters() {
            XmlParametersList = new List<ACXmlParameter>();
        }
    }
}
