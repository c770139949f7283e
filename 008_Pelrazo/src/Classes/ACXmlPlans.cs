/*
 * Maps an XML table of plans onto objects. The root element lägestabell deserializes into
 * ACXmlPlans, and every child plan element becomes an ACXmlPlan. Each plan holds string codes,
 * titles and GUIDs for its property, building and floor, plus a room GUID and code. Because
 * ACXmlPlans is an ObservableCollection, adding or removing plans after loading raises change
 * notifications for any bound list.
 */
namespace Pelrazo.Classes
{
    using System.Collections.ObjectModel;
    using System.Xml.Serialization;

    [XmlRoot("lägestabell")]
    public class ACXmlPlans : ObservableCollection<ACXmlPlan>
    {
        public ACXmlPlans()
        {            
        }
    }

    
    /// <summary>
    /// XmlType names the item element, so each plan child under the root is read as one ACXmlPlan.
    /// Children with other names are skipped by the serializer.
    /// </summary>
    [XmlType("plan")]
	public class ACXmlPlan
	{
        private string propertyCode;
        
        [XmlElement("Fastighetsbeteckning")]
		public string PropertyCode
		{
			get { return this.propertyCode; }
			set { this.propertyCode = value; }
		}

        private string propertyTitle;

        [XmlElement("Fastighetsbeskrivning")]
		public string PropertyTitle
		{
			get { return this.propertyTitle; }
			set { this.propertyTitle = value; }
		}

        /// <summary>
        /// GUIDs are kept as raw strings, so no format check happens when a file is read.
        /// </summary>
        private string propertyGuid;

        [XmlElement("Fastighets_GUID")]
		public string PropertyGuid
		{
			get { return this.propertyGuid; }
			set { this.propertyGuid = value; }
		}

        private string buildingCode;

        [XmlElement("Byggnadsbeteckning")]
		public string BuildingCode
		{
			get { return this.buildingCode; }
			set { this.buildingCode = value; }
		}

        private string buildingTitle;

        [XmlElement("Byggnadsbeskrivning")]
		public string BuildingTitle
		{
			get { return this.buildingTitle; }
			set { this.buildingTitle = value; }
		}

        private string buildingGuid;

        [XmlElement("Byggnads_GUID")]
		public string BuildingGuid
		{
			get { return this.buildingGuid; }
			set { this.buildingGuid = value; }
		}

        private string floorCode;

        [XmlElement("Planbeteckning")]
		public string FloorCode
		{
			get { return this.floorCode; }
			set { this.floorCode = value; }
		}

        private string floorTitle;

        [XmlElement("Planbeskrivning")]
		public string FloorTitle
		{
			get { return this.floorTitle; }
			set { this.floorTitle = value; }
		}

        private string floorGuid;

        [XmlElement("Plan_GUID")]
		public string FloorGuid
		{
			get { return this.floorGuid; }
			set { this.floorGuid = value; }
		}

        private string roomGuid;

        [XmlElement("Rum_GUID")]
        public string RoomGuid
        {
            get { return this.roomGuid; }
            set { this.roomGuid = value; }
        }

        private string roomCode;

        [XmlElement("Rumsnr")]
        public string RoomCode
        {
            get { return this.roomCode; }
            set { this.roomCode = value; }
        }

 

        public ACXmlPlan()
		{
		}
	}

}
