/*
 * Models one entry of a nested XML list for XmlSerializer. Four string fields map to the
 * item-value, item-description, item-definition and item-referencelist elements. Repeated
 * list-item children deserialize into ListItemList, so entries can form a tree of any depth.
 */
namespace Pelrazo.Classes
{
    using System.Collections.Generic;
    using System.Xml.Serialization;

    public class ACXmlListItem
    {

        private string itemValueField;

        private string itemDescriptionField;

        private string itemDefinitionField;

        private string itemReferenceListField;

        /// <summary>
        /// Stays null when the element has no list-item children, because nothing in this class
        /// creates the list.
        /// </summary>
        private List<ACXmlListItem> listItemListField;

        private string displayInfo;

        [XmlElement("item-value")]
        public string ItemValue
        {
            get { return this.itemValueField; }
            set { this.itemValueField = value; }
        }

        [XmlElement("item-description")]
        public string ItemDescription
        {
            get { return this.itemDescriptionField; }
            set { this.itemDescriptionField = value; }
        }

        [XmlElement("item-definition")]
        public string ItemDefinition
        {
            get { return this.itemDefinitionField; }
            set { this.itemDefinitionField = value; }
        }

        [XmlElement("item-referencelist")]
        public string ItemReferenceList
        {
            get { return this.itemReferenceListField; }
            set { this.itemReferenceListField = value; }
        }

        [XmlElement("list-item")]
        public List<ACXmlListItem> ListItemList
        {
            get { return this.listItemListField; }
            set { this.listItemListField = value; }
        }

        /// <summary>
        /// This property has no XmlElement name, so XmlSerializer still reads and writes it under
        /// its own property name, DisplayInfo.
        /// </summary>
        public string DisplayInfo
        {
            get { return this.displayInfo; }
            set { this.displayInfo = value; }
        }

        /// <summary>
        /// Copies only the four XML string fields. ListItemList and DisplayInfo stay null on the
        /// copy, so this item's children are not carried over.
        /// </summary>
        public ACXmlListItem CloneExceptItemsList()
        {
            ACXmlListItem vAcListItem = new ACXmlListItem();

            vAcListItem.ItemValue = this.ItemValue;
            vAcListItem.ItemDescription = this.ItemDescription;
            vAcListItem.ItemDefinition = this.ItemDefinition;
            vAcListItem.ItemReferenceList = this.ItemReferenceList;

            return vAcListItem;
        }
    }


}
