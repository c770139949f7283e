/*
 * Holds one parameter entry of the parameters xml; XmlSerializer reads and writes every property
 * as an attribute. XmlSerializer calls the parameterless constructor and then sets only the
 * attributes present in the xml. As a result, missing attributes stay as the empty strings set in
 * the constructor, except TitleType, which stays null. Clone returns a new instance with the same
 * values.
 */
using System;

namespace Pelrazo.Classes
{
    public class ACXmlParameter
    {
        private string mCategory;
        private string mClassList;
        private string mValueList;
        private string mGroup;
        private string mType;
        private string mTitle;
        /// <summary>
        /// TitleType is the only field the constructor leaves unset, so it is null unless the xml
        /// or a caller supplies it.
        /// </summary>
        private string mTitleType;
        private string mTakeValueFromColumn;

        [System.Xml.Serialization.XmlAttribute]
        public string Category
        {
            get { return mCategory; }
            set { mCategory = value; }
        }
        [System.Xml.Serialization.XmlAttribute]
        public string ClassList
        {
            get { return mClassList; }
            set { mClassList = value; }
        }
        [System.Xml.Serialization.XmlAttribute]
        public string ValueList
        {
            get { return mValueList; }
            set { mValueList = value; }
        }
        [System.Xml.Serialization.XmlAttribute]
        public string Group
        {
            get { return mGroup; }
            set { mGroup = value; }
        }
        [System.Xml.Serialization.XmlAttribute]
        public string Type
        {
            get { return mType; }
            set { mType = value; }
        }
        [System.Xml.Serialization.XmlAttribute]
        public string Title
        {
            get { return mTitle; }
            set { mTitle = value; }
        }
        [System.Xml.Serialization.XmlAttribute]
        public string TitleType
        {
            get { return mTitleType; }
            set { mTitleType = value; }
        }
        [System.Xml.Serialization.XmlAttribute]
        public string TakeValueFromColumn
        {
            get { return mTakeValueFromColumn; }
            set { mTakeValueFromColumn = value; }
        }

        public ACXmlParameter()
        {
            Category = "";
            TakeValueFromColumn = "";
            ClassList = "";
            ValueList = "";
            Group = "";
            Type = "";
            Title = "";
        }

        /// <summary>
        /// string.Copy throws on a null argument, so Clone fails if any copied property was set to
        /// null after construction; TitleType is assigned directly and may be null.
        /// </summary>
        public ACXmlParameter Clone()
        {
            return new ACXmlParameter()
            {
                Category = string.Copy(Category),
                TakeValueFromColumn = string.Copy(TakeValueFromColumn),
                ClassList = string.Copy(ClassList),
                ValueList = string.Copy(ValueList),
                Group = string.Copy(Group),
                Type = string.Copy(Type),
                Title = string.Copy(Title),
                TitleType = TitleType
            };
        }
    }
}
