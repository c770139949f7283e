/*
 * Describes one parameter definition for XmlSerializer, with each property read from an XML
 * attribute of the same name. The constructor sets every property to "", so an absent attribute
 * leaves an empty string rather than null. The ToUpper calls in the creators and updaters rely on
 * this. Clone copies all eight strings. CloneAsACParameterToUpdate copies them into an update
 * entry whose Value starts empty.
 */
using System;

namespace Pelrazo.Classes
{
    public class ACXmlParameter
    {
        /// <summary>
        /// Matched case-insensitively against the ACHelper category constants to decide which
        /// elements the parameter belongs to.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string Category { get; set; }
        [System.Xml.Serialization.XmlAttribute]
        public string ClassList { get; set; }
        [System.Xml.Serialization.XmlAttribute]
        public string ValueList { get; set; }
        [System.Xml.Serialization.XmlAttribute]
        public string Group { get; set; }
        /// <summary>
        /// Mapped by ACParametersCreator to Area, Number, Length or Integer, with Text for anything
        /// else.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string Type { get; set; }
        [System.Xml.Serialization.XmlAttribute]
        public string Title { get; set; }
        /// <summary>
        /// Compared upper-cased with ACHelper.kTitleTypeUpperAREASTANDARD to decide whether
        /// area-standard creation is optional.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string TitleType { get; set; }
        [System.Xml.Serialization.XmlAttribute]
        public string TakeValueFromColumn { get; set; }

        public ACXmlParameter()
        {
            this.Category = "";
            this.TakeValueFromColumn = "";

            this.ClassList = "";
            this.ValueList = "";
            this.Group = "";
            this.Type = "";
            this.Title = "";
            this.TitleType = "";
        }

        public ACXmlParameter Clone()
        {
            return new ACXmlParameter()
            {
                Category = String.Copy(this.Category),
                TakeValueFromColumn = String.Copy(this.TakeValueFromColumn),
                ClassList = String.Copy(this.ClassList),
                ValueList = String.Copy(this.ValueList),
                Group = String.Copy(this.Group),
                Type = String.Copy(this.Type),
                Title = String.Copy(this.Title),
                TitleType = String.Copy(this.TitleType),
            };
        }

        /// <summary>
        /// Value starts empty and is filled later with the text to write into the element
        /// parameter.
        /// </summary>
        public ACParameterToUpdate CloneAsACParameterToUpdate()
        {
            return new ACParameterToUpdate()
            {
                Category = String.Copy(this.Category),
                TakeValueFromColumn = String.Copy(this.TakeValueFromColumn),

                ClassList = String.Copy(this.ClassList),
                ValueList = String.Copy(this.ValueList),
                Group = String.Copy(this.Group),
                Type = String.Copy(this.Type),
                Title = String.Copy(this.Title),
                TitleType = String.Copy(this.TitleType),
                Value = "",
            };
        }

    }
}
