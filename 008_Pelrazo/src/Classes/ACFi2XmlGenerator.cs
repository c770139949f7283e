/*
 * Builds an FI2 property message from an ACProperty tree, writes it as XML next to the Revit
 * project file and opens it. Export fills the header first, using a sender whose references are
 * read from project information parameters and a verb/noun message task. It then walks the
 * property, its structures, floors and rooms, and adds each one in two places. One is a nested
 * view tree that holds only id attributes. The other is a set of flat data lists that hold the
 * full records built by the Get...Info helpers, where each room becomes a space with up to four
 * areas.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Diagnostics;
using System.Windows.Forms;
using System.IO;
using Galberix.Fi2express;
using Process = System.Diagnostics.Process;
using Galberix.Fi2express.Propertymessage;


namespace Pelrazo.Classes
{
    public class ACFi2XmlGenerator // zodat instancie kan worden aangemaakt..
    {

        /// <summary>
        /// Resets the static ACHelper.CurrentIdNumber to zero, so every new generator restarts that
        /// shared counter. Any other code reading the counter sees the reset too.
        /// </summary>
        public ACFi2XmlGenerator() // default constructor...
        {

            ACHelper.CurrentIdNumber = 0;

        } // end constructor



        /// <summary>
        /// This method try to make fi2xml from the revit property ...
        /// </summary>
        public void Export(ACProperty pACProperty, ACXmlParameters pXmlParameters)
        {



            // Messageheader and Messagedata come from this object and are filled in place below,
            // not replaced.
            Propertymessage FI2PropertyMessage = new Propertymessage();


            // Sender and message task are built before the header because the header only stores
            // references to them.
            Sender Sender = GetSenderWithReferencesInfo(pXmlParameters);
            MessageTask MessageTask = GetMessageTypeVerbNounInfo(pXmlParameters);


            // Fill header ...
            Messageheader MessageHeader = FI2PropertyMessage.Messageheader;//attribuut Messageheader fi2propertyMessge in het object FI2PropertyMessage steken

            MessageHeader.Sender = Sender;
            MessageHeader.Version = "1.3";
            MessageHeader.Messageversion = "1.0";
            // Message id and session id are two separate fresh GUIDs, so they change on every
            // export even for the same model. Messagecount is 1 because each file holds this
            // single message.
            MessageHeader.Messageid = Guid.NewGuid().ToString();
            MessageHeader.Messagedate = DateTime.Now;
            MessageHeader.Sessionidentity = Guid.NewGuid().ToString();
            MessageHeader.Messagecount = 1;
            MessageHeader.Messagetask = MessageTask;


            PropertymessageData Messagedata = FI2PropertyMessage.Messagedata;

            // Add Fi2ExpresView view ...
            PropertyView006 ViewProperty = new PropertyView006();
            // A single PropertyView006 holds the whole view tree for this export.
            Messagedata.ViewList.Add(ViewProperty);


            // add create property to view ...
            Property ItemProperty = new Property() { IdAttribute = pACProperty.IdRevit };
            // The returned ViewItem becomes the parent for structure items, so the nesting runs
            // property, then structure, then floor, then space.
            ViewItem ViewItemProperty = ViewProperty.ViewItems.Add(ItemProperty);


            Property XmlPropertyData = GetXmlPropertyInfo(pACProperty);
            Messagedata.DataList.Properties.Add(XmlPropertyData);


            // Empty collections simply add no children, so a property without structures yields a
            // message with only the property record and its view item.
            foreach (ACStructure acStructure in pACProperty.Structures)
            {


                // Add create Structure to view ...
                Structure ItemStructure = new Structure() { IdAttribute = acStructure.IdRevit };
                ViewItem ViewItemStructure = ViewItemProperty.ViewItems.Add(ItemStructure);

                Structure XMLStructureData = GetXMLStructureInfo(acStructure);
                Messagedata.DataList.Structures.Add(XMLStructureData);


                foreach (ACFloor acFloor in acStructure.Floors)
                {


                    // Add create Floor to view ...
                    Floor ItemFloor = new Floor() { IdAttribute = acFloor.IdRevit };
                    ViewItem ViewItemFloor = ViewItemStructure.ViewItems.Add(ItemFloor);

                    Floor XMLFloorData = GetXMLFloorInfo(acFloor);
                    Messagedata.DataList.Floors.Add(XMLFloorData);

                    foreach (ACRoom room in acFloor.Rooms)
                    {


                        // Add create space (=room) to view
                        Space ItemSpace = new Space() { IdAttribute = room.IdRevit };
                        // Spaces are leaves of the view tree, so the returned ViewItem is not
                        // kept.
                        ViewItemFloor.ViewItems.Add(ItemSpace);

                        Space XMLSpaceData = GetXMLRoomInfo(room);
                        Messagedata.DataList.Spaces.Add(XMLSpaceData);


                    } // end foreach ...

                } // end foreach ...

            } // end foreach ...


            // Only saving and opening are guarded here. An exception while building the message
            // reaches the caller instead.
            try
            {
                string XmlPathFile = GetXmlPathFile();


                // Writes the FI2PropertyMessage to an xml...
                FI2PropertyMessage.Save(XmlPathFile);


                // open xml file with the default program ...
                Process.Start(XmlPathFile);

            }
            catch (Exception ex)
            {

                // Failures are shown as message plus stack trace and not rethrown, so Export
                // returns normally either way.
                System.Windows.Forms.MessageBox.Show(ex.Message + "\n\n" + ex.StackTrace);
            }




        } // end method ...


        /// <summary>
        /// This method builds the path of the XML file
        /// </summary>
        private string GetXmlPathFile()
        {

            // PathName is an empty string when the Revit project has not been saved yet.
            string revitFileName = ACApplication.Document.PathName;
            string path = "";
            string filenavn = "";

            // Unsaved projects fall back to the user's documents folder with the name NoFileName.
            // For example, an unsaved project gives Documents\NoFileName_Fi2XmlRevit.xml.
            if (revitFileName == "")
            {

                path = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                filenavn = "NoFileName";

            }
            else
            {
                filenavn = System.IO.Path.GetFileNameWithoutExtension(revitFileName);
                path = System.IO.Path.GetDirectoryName(revitFileName);
            } // end if ...





            // For example, Projects\House.rvt gives Projects\House_Fi2XmlRevit.xml, so repeated
            // exports of one project reuse the same file name.
            string XmlPathFile = path + System.IO.Path.DirectorySeparatorChar + filenavn + "_Fi2XmlRevit.xml";

            return XmlPathFile;

        } // end method ...





        // GetSenderWithReferencesInfo ...
        private Sender GetSenderWithReferencesInfo(ACXmlParameters pXmlParameters)
        {


            Sender sender = new Sender() { SystemIdentity = "Pelrazo Fi2XML Tool from Revit" };


            // Clearing guarantees the reference list holds only the parameters added by the loop
            // below.
            sender.References.Clear();

            ACParametersManager ParameterManager = new ACParametersManager(ACApplication.UIDocument);



            // Each parameter in this list becomes one sender reference, keyed by its Title.
            List<ACXmlParameter> ParameterList = ACHelper.GetReferenceParametersList(pXmlParameters);

            foreach (ACXmlParameter XmlParametersReference in ParameterList)
            {
                ACParameterInfo ProjectParameterinfo = new ACParameterInfo() { ParameterName = XmlParametersReference.Title };


                // Looks up the project information parameter named by Title and writes its current
                // value into ProjectParameterinfo.ParameterValue.
                ParameterManager.UpdateParameterValueOfProjectInfoFromModel(ProjectParameterinfo);

                // The reference stores name and value, with the parameter's ValueList as its
                // scheme URL.
                Value Reference = new Value(ProjectParameterinfo.ParameterName, ProjectParameterinfo.ParameterValue, null, null, null);
                Reference.Scheme = new Scheme();
                Reference.Scheme.Url = XmlParametersReference.ValueList; // de keuze...


                sender.References.Add(Reference);
            } // end foreach ...


            return sender;
        }


        // GetMessageTypeVerbNounInfo ...
        private MessageTask GetMessageTypeVerbNounInfo(ACXmlParameters pXmlParameters)
        {


            // Either parameter may be missing. In that case its class name and scheme id both
            // become empty strings rather than failing.
            ACXmlParameter ParameterVerb = ACHelper.GetMessageTypeVerbParameter(pXmlParameters);
            ACXmlParameter ParameterNoun = ACHelper.GetMessageTypeNounParameter(pXmlParameters);




            string verbName = ParameterVerb == null ? "" : ParameterVerb.Title;
            string nounName = ParameterNoun == null ? "" : ParameterNoun.Title;


            // The scheme id is ClassList stripped of folder and extension. For example, a
            // ClassList of lists\Verbs.xml gives Verbs.
            string verbSchemeId = ParameterVerb == null ? "" : Path.GetFileNameWithoutExtension(ParameterVerb.ClassList);
            string nounSchemeId = ParameterNoun == null ? "" : Path.GetFileNameWithoutExtension(ParameterNoun.ClassList);



            Class verb = new Class(verbName, null, null) { Scheme = new Scheme() { Id = verbSchemeId } };
            Class noun = new Class(nounName, null, null) { Scheme = new Scheme() { Id = nounSchemeId } };

            MessageTask messagetask = new MessageTask()
            {
                Verb = verb,
                Noun = noun
            };



            return messagetask;
        }

        private Object GetDocumentLinkOfFi2Express()
        {


            // build document info ...

            Class documentType = new Class("RVT", "11111", Guid.NewGuid().ToString());



            // revit file name...
            String fileName = ACApplication.Document.PathName;
            String documentName = System.IO.Path.GetFileName(fileName);
            Id documentId = new Id(documentName, "RVT", null, null);


            DocumentLink documentlink = new DocumentLink() { Linktype = "file", Value = fileName };

            User user = new User();
            user.Classes.Add(documentType);


            Galberix.Fi2express.Document document = new Galberix.Fi2express.Document()
            {
                DocumentType = DocumentChoiceType.@enum
            };


            return documentType;

        } // end method ...



        private Property GetXmlPropertyInfo(ACProperty pProperty)
        {



            var property = new Property();
            property.IdAttribute = pProperty.IdRevit;
            property.GuidAttribute = pProperty.GUID;




            // Two ids are added: the code labelled by XmlParameterIDorCode, and the GUID labelled
            // by XmlParameterGUID. The GUID is also set as an attribute above.
            property.Ids.Add(pProperty.Code, pProperty.XmlParameterIDorCode, null, null);
            property.Ids.Add(pProperty.GUID, pProperty.XmlParameterGUID, null, null);
            // Property uses the Names collection, while structure, floor and space set a single
            // Name.
            property.Names.Add(pProperty.Title);





            return property;

        } // end method ...            





        // Make the structure Xml infoncode..
        private Structure GetXMLStructureInfo(ACStructure pStructure)
        {


            var structure = new Structure();
            structure.IdAttribute = pStructure.IdRevit;
            structure.GuidAttribute = pStructure.GUID;

            // Same two-id pattern as the property: the code under XmlParameterIDorCode and the
            // GUID under XmlParameterGUID.
            structure.Ids.Add(pStructure.Code, pStructure.XmlParameterIDorCode, null, null);
            structure.Ids.Add(pStructure.GUID, pStructure.XmlParameterGUID, null, null);


            structure.Name = pStructure.Title;

            return structure;

        } // end method ...





        // make the Xml info of Floor ...
        private Floor GetXMLFloorInfo(ACFloor pFloor)
        {


            var floor = new Floor();
            floor.IdAttribute = pFloor.IdRevit;
            floor.GuidAttribute = pFloor.GUID;

            // Floors get the same code and GUID id pair as properties and structures.
            floor.Ids.Add(pFloor.Code, pFloor.XmlParameterIDorCode, null, null);
            floor.Ids.Add(pFloor.GUID, pFloor.XmlParameterGUID, null, null);
            floor.Name = pFloor.Title;



            return floor;

        } // end method ...




        // make the Xml info of Room ...
        private Space GetXMLRoomInfo(ACRoom pRoom)
        {



            #region maak her de area objects aan ..
            Area XmlAreaBRA = null;
            Area XmlAreaBTA = null;
            Area XmlAreaNTA = null;
            Area XmlAreaStandard = null;




            // scheme is useing for the four cases ...
            Scheme scheme = new Scheme();


            scheme.Url = pRoom.ClassListUrl;


            // bra...
            if (pRoom.PolygonCollectionBRA.Count > 0)
            {

                Shape ShapeBRA = new Shape();
                ShapeBRA.Polygons = pRoom.PolygonCollectionBRA;

                // The value is rounded to three decimals through text. For example, 12.34567
                // becomes "12.346" and then 12.346m. Formatting and parsing both use the current
                // culture, so the separator matches.
                XmlAreaBRA = new Area(pRoom.TitleXmlAreaBRA, decimal.Parse(pRoom.AreaBRA.ToString("F3")), "m2")
                {
                    Scheme = scheme
                };


                XmlAreaBRA.Shapes.Add(ShapeBRA);

            } // end if ...



            // bta...
            if (pRoom.PolygonCollectionBTA.Count > 0)
            {

                Shape ShapeBTA = new Shape();
                ShapeBTA.Polygons = pRoom.PolygonCollectionBTA;

                XmlAreaBTA = new Area(pRoom.TitleXmlAreaBTA, decimal.Parse(pRoom.AreaBTA.ToString("F3")), "m2")
                {
                    Scheme = scheme
                };

                XmlAreaBTA.Shapes.Add(ShapeBTA);

            } // end if ...



            // nta...
            if (pRoom.PolygonCollectionNTA.Count > 0)
            {

                Shape ShapeNTA = new Shape();
                ShapeNTA.Polygons = pRoom.PolygonCollectionNTA;

                XmlAreaNTA = new Area(pRoom.TitleXmlAreaNTA, decimal.Parse(pRoom.AreaNTA.ToString("F3")), "m2")
                {
                    Scheme = scheme
                };

                XmlAreaNTA.Shapes.Add(ShapeNTA);

            } // end if ...


            // Standard..
            if (pRoom.PolygonCollectionAreaStandard.Count > 0)
            {

                Shape ShapeStandard = new Shape();
                ShapeStandard.Polygons = pRoom.PolygonCollectionAreaStandard;

                XmlAreaStandard = new Area(pRoom.TitleXmlAreaStandard, decimal.Parse(pRoom.AreaStandard.ToString("F3")), "m2")
                {
                    Scheme = scheme
                };

                XmlAreaStandard.Shapes.Add(ShapeStandard);

            } // end if ...

            #endregion  ..
            var space = new Space();
            space.IdAttribute = pRoom.IdRevit;
            space.GuidAttribute = pRoom.GUID;

            space.Name = pRoom.Title;
            // Height is kept in millimetres, while the perimeter is divided by 1000 to give
            // metres.
            space.Height = new UnitValue((pRoom.HeightInMM), "mm");
            space.Perimeter = new UnitValue((pRoom.PerimeterInMM / 1000), "m");


            // add area objects...
            if (XmlAreaBRA != null) space.Areas.Add(XmlAreaBRA);
            if (XmlAreaBTA != null) space.Areas.Add(XmlAreaBTA);
            if (XmlAreaNTA != null) space.Areas.Add(XmlAreaNTA);
            if (XmlAreaStandard != null) space.Areas.Add(XmlAreaStandard);


            // The space carries code, GUID and title ids, each labelled by its configured
            // parameter name, plus one id per extra parameter.
            space.Ids.Add(pRoom.Code, pRoom.XmlParameterIDorCode, null, null);
            space.Ids.Add(pRoom.GUID, pRoom.XmlParameterGUID, null, null);
            space.Ids.Add(pRoom.Title, pRoom.XmlParameterTitle, null, null);




            // add other parameters...
            foreach (ACParameterInfo parameterinfo in pRoom.OtherParametersList)
            {

                // Extra parameters are stored as ids whose label is the parameter name and whose
                // value is the parameter value.
                space.Ids.Add(parameterinfo.ParameterValue, parameterinfo.ParameterName, null, null);
            } // end foreach ...







            // Classes and Usage are built from the same code and class list URL, but as separate
            // Class objects.
            Class spaceClass = new Class(pRoom.TakeValueFromColumnCode, null, null) { Scheme = new Scheme(null, null, pRoom.ClassListUrl) };
            space.Classes.Add(spaceClass);

            Class space_usage = new Class(pRoom.TakeValueFromColumnCode, null, null) { Scheme = new Scheme(null, null, pRoom.ClassListUrl) };
            space.Usage = space_usage;







            return space;

        } // end method ...



    } // end class ...







} // end namespace ...
