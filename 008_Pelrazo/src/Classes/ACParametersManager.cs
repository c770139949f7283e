/*
 * Binds shared instance parameters to project information or rooms, writes and reads their values,
 * and gathers room data for export. Binding points the application's shared parameter file at a
 * file in the folder ACHelper.GetDllPath gives and takes or creates the group. It then, in one
 * transaction, creates missing definitions and binds each one to the chosen category. The export
 * path reads every configured XML parameter from each placed room into an ACRoom and keeps the
 * rooms that pass the GUID filter. Boundary polygons in millimetres come from the room itself for
 * the standard area and from linked Area elements for the BRA, BTA and NTA kinds.
 */
using Galberix.Fi2express;
using Document = Autodesk.Revit.DB.Document;
using Area = Autodesk.Revit.DB.Area;
using Element = Autodesk.Revit.DB.Element;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk;
using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Analysis;
using Autodesk.Revit.UI;

namespace Pelrazo.Classes
{
    /// <summary>
    /// Binding work goes through the document stored at construction, while transactions and value
    /// reads and writes go through ACApplication.Document, so both must refer to the same model.
    /// </summary>
    public class ACParametersManager
    {
        //-->Constants
        const string _kSharedParametersFileName = "Fi2XMLRevit_SharedParameters.txt";
        /// <summary>
        /// Definitions are looked up and created only inside this group of the shared parameter
        /// file, so a parameter of the same name in another group is not found.
        /// </summary>
        const string _kSharedParametersGroupName = "Fi2XMLRevit";
        //<--Constants

        //-->Members
        DefinitionGroup _DefinitionGroupParameters = null;
        UIDocument _UIDocument = null;
        Document _Document = null;
        //<--Members
        
        //-->Properties
        DefinitionGroup DefinitionGroupParameters
        {
            get
            {
                return _DefinitionGroupParameters;
            }
            set 
            { 
                _DefinitionGroupParameters = value;
            }
        }
        UIDocument UIDocument
        {
            get
            {
                return _UIDocument;
            }
            set
            { 
                _UIDocument = value;
            }
        }
        Document Document
        {
            get
            {
                return _Document;
            }
            set 
            {
                _Document = value;
            }
        }
        //<--Properties

        //-->Constructors
        public ACParametersManager(UIDocument pUIDocument)
        {
            UIDocument = pUIDocument;
            // The document is fixed here, and every later binding call acts on this model.
            Document = UIDocument.Document;
        }
        //<--Constructors

        //-->Methods for creating/adding the parameters in revit model
        public void AddParametersToModelOrProject(List<ACParameterInfo> pParametersInfoList)
        {
            // Project information is a single element, so binding to its category gives the model
            // one set of these values.
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_ProjectInformation);
        }
        public void AddParametersToRooms(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Rooms);
        }
        //<--

        //-->Methods for updating values in model, the parameters were already created
        public void UpdateParametersValuesToModelOtherThanRooms(List<ACParameterInfo> pParametersInfoList)
        {
            // Parameter.Set changes the model, so the writes run in their own transaction,
            // committed at the end; Start fails if another transaction is already open on the
            // document.
            using (Transaction t = new Transaction(ACApplication.Document, "Add Parameters"))
            {
                t.Start();

                ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
                Parameter parameter = null;

                foreach (ACParameterInfo pParameterInfo in pParametersInfoList)
                {
                    // Parameters are found by name, and names with no match on the project
                    // information are skipped without error.
                    parameter = ACVersionHandler.GetParameterUsingName(projectInfo, pParameterInfo.ParameterName);
                    if (parameter != null)
                    {
                        parameter.Set(pParameterInfo.ParameterValue);
                    }
                }

                t.Commit();
            }
        }
        /// <summary>
        /// Opens no transaction of its own: the caller must already have one open on the room's
        /// document, since Parameter.Set modifies the model.
        /// </summary>
        public void UpdateParametersValuesToRoomInModel(Room pRoom, List<ACParameterInfo> pParametersInfoList, Transaction pTransaction)
        {
            Parameter parameter = null;

            foreach (ACParameterInfo pParameterInfo in pParametersInfoList)
            {
                parameter = ACVersionHandler.GetParameterUsingName(pRoom, pParameterInfo.ParameterName);
                if (parameter != null)
                {
                    parameter.Set(pParameterInfo.ParameterValue);
                }
            }
        }

        //-->Methods for reading values from the model
        public List<ACRoom> GetParametersAndValuesForRooms(List<Room> pRevitRoomsList, double levelElevation, ACXmlParameters pXmlParameters, bool isOnlyExportRoomWithGUID, bool isProjectNorth)
        {
            List<ACRoom> aPelrazoRoomList = new List<ACRoom>();
            // An empty input returns an empty list before any transaction is started.
            if (pRevitRoomsList.Count == 0)
            {
                return aPelrazoRoomList;
            }

            List<ACXmlParameter> aParameterList = ACHelper.GetRoomParametersList(pXmlParameters);
            // The class list URL comes from the first room parameter whose ClassList differs from
            // the empty string, and a null ClassList also passes this test; if none qualifies,
            // every room gets an empty URL.
            ACXmlParameter aParamFirstRoom = aParameterList.Where(p => p.ClassList != "").FirstOrDefault();
            string urlClassList = aParamFirstRoom == null ? "" : aParamFirstRoom.ClassList;

            // Started but never committed: disposing it rolls it back, so nothing done while
            // reading is kept in the model.
            Transaction transGetParameters = new Transaction(ACApplication.Document, "Get Parameters");
            try
            {
                transGetParameters.Start();

                // These flags start false and turn true the first time a room meets a matching
                // title type; they then stay true for the later rooms and decide which area
                // polygons AddPolygonsOfAreaObjects builds.
                bool isAreaBRARequired = false;
                bool isAreaBTARequired = false;
                bool isAreaNTARequired = false;
                bool isAreaStandardRequired = false;

                foreach (Room room in pRevitRoomsList)
                {
                    // Rooms without a location, such as unplaced ones, are left out of the result
                    // and never set the area flags.
                    if (room.Location != null)
                    {
                        ACRoom aPelrazoRoom = new ACRoom();
                        aPelrazoRoom.IdRevit = room.Id.ToString();
                        // Height and perimeter come from Revit in feet and are stored in
                        // millimetres as decimals.
                        aPelrazoRoom.HeightInMM = (decimal)room.UnboundedHeight.FeetToMillimeter();
                        aPelrazoRoom.PerimeterInMM = (decimal)room.Perimeter.FeetToMillimeter();
                        aPelrazoRoom.ClassListUrl = urlClassList;

                        // Each XML parameter is matched by its upper-cased TitleType against the
                        // ACHelper constants, so those constants must be upper case; when two
                        // entries share a type, the later one overwrites the earlier value.
                        foreach (ACXmlParameter aParameter in aParameterList)
                        {
                            string titleType = aParameter.TitleType.ToUpper();
                            if (titleType == ACHelper.kTitleTypeUpperAreaBRA)
                            {
                                // The value is read from the room parameter named by the XML
                                // title, and that title is kept with it for output.
                                aPelrazoRoom.AreaBRA = ACHelper.GetAreaParameterValueAsDouble(room, aParameter.Title);
                                aPelrazoRoom.TitleXmlAreaBRA = aParameter.Title;
                                isAreaBRARequired = true;
                            }
                            else if (titleType == ACHelper.kTitleTypeUpperAreaBTA)
                            {
                                aPelrazoRoom.AreaBTA = ACHelper.GetAreaParameterValueAsDouble(room, aParameter.Title);
                                aPelrazoRoom.TitleXmlAreaBTA = aParameter.Title;
                                isAreaBTARequired = true;
                            }
                            else if (titleType == ACHelper.kTitleTypeUpperAreaNTA)
                            {
                                aPelrazoRoom.AreaNTA = ACHelper.GetAreaParameterValueAsDouble(room, aParameter.Title);
                                aPelrazoRoom.TitleXmlAreaNTA = aParameter.Title;
                                isAreaNTARequired = true;
                            }
                            else if (titleType == ACHelper.kTitleTypeUpperAREASTANDARD)
                            {
                                // Unlike the other area kinds, the value always comes from the
                                // room's parameter named Area, and the XML title is only recorded.
                                aPelrazoRoom.AreaStandard = ACHelper.GetAreaParameterValueAsDouble(room, "Area");
                                aPelrazoRoom.TitleXmlAreaStandard = aParameter.Title;
                                isAreaStandardRequired = true;
                            }
                            else if (titleType == ACHelper.kTitleTypeGUIDUpper)
                            {
                                aPelrazoRoom.GUID = ACHelper.GetParameterValueString(room, aParameter.Title);
                                aPelrazoRoom.XmlParameterGUID = aParameter.Title;
                            }
                            else if (titleType == ACHelper.kTitleTypeTitleUpper)
                            {
                                aPelrazoRoom.Title = ACHelper.GetParameterValueString(room, aParameter.Title);
                                aPelrazoRoom.XmlParameterTitle = aParameter.Title;
                                // TakeValueFromColumn must not be null for this type, since
                                // ToUpper is called on it.
                                if (aParameter.TakeValueFromColumn.ToUpper() == "NAME")
                                {
                                    aPelrazoRoom.TakeValueFromColumnName = aPelrazoRoom.Title;
                                }
                            }
                            else if (titleType == ACHelper.kTitleTypeIDorCodeUpper)
                            {
                                aPelrazoRoom.Code = ACHelper.GetParameterValueString(room, aParameter.Title);
                                aPelrazoRoom.XmlParameterIDorCode = aParameter.Title;
                                if (aParameter.TakeValueFromColumn.ToUpper() == "CODE")
                                {
                                    aPelrazoRoom.TakeValueFromColumnCode = aPelrazoRoom.Code;
                                }
                            }
                            else if (titleType == ACHelper.kTitleTypeOtherUpper || titleType == ACHelper.kTitleTypeGeneralUpper)
                            {
                                // A general or other parameter can feed the name, code or
                                // description column and is also added to OtherParametersList, so
                                // its value appears in both places.
                                string value = ACHelper.GetParameterValueString(room, aParameter.Title);
                                if (aParameter.TakeValueFromColumn.ToUpper() == "NAME")
                                {
                                    aPelrazoRoom.TakeValueFromColumnName = value;
                                }
                                else if (aParameter.TakeValueFromColumn.ToUpper() == "CODE")
                                {
                                    aPelrazoRoom.TakeValueFromColumnCode = value;
                                }
                                else if (aParameter.TakeValueFromColumn.ToUpper() == "DESCRIPTION")
                                {
                                    aPelrazoRoom.TakeValueFromColumnDescription = value;
                                }

                                string valueParam = ACHelper.GetParameterValueString(room, aParameter.Title);
                                {
                                    ACParameterInfo aOtherParameter = new ACParameterInfo()
                                    {
                                        ParameterName = aParameter.Title,
                                        ParameterValue = valueParam
                                    };
                                    aPelrazoRoom.OtherParametersList.Add(aOtherParameter);
                                }
                            }
                            else
                            {
                                // A title type matched by none of the branches above goes only
                                // into OtherParametersList.
                                string valueParam = ACHelper.GetParameterValueString(room, aParameter.Title);
                                {
                                    ACParameterInfo aOtherParameter = new ACParameterInfo()
                                    {
                                        ParameterName = aParameter.Title,
                                        ParameterValue = valueParam
                                    };
                                    aPelrazoRoom.OtherParametersList.Add(aOtherParameter);
                                }
                            }
                        }//foreach (ACXmlParameter aParameter in aParameterList)

                        bool isToExport = false;
                        // With the GUID filter on, a room whose GUID is null or empty is read in
                        // full but never added to the result.
                        if (isOnlyExportRoomWithGUID)
                        {
                            if (aPelrazoRoom.GUID != null && aPelrazoRoom.GUID != "")
                            {
                                isToExport = true;
                            }
                        }
                        else
                        {
                            isToExport = true;
                        }

                        if (isToExport)
                        {
                            // The standard-area outline is the room's own boundary; the BRA, BTA
                            // and NTA outlines are filled later from Area elements.
                            if (isAreaStandardRequired)
                            {
                                aPelrazoRoom.PolygonCollectionAreaStandard = GetBoundaryPolygons(room, isProjectNorth);
                            }

                            aPelrazoRoomList.Add(aPelrazoRoom);
                        }
                    } //if (room.Location != null)
                }//foreach (Room room in roomsList)

                // Runs after every room is collected, because it matches Area elements against the
                // finished list.
                AddPolygonsOfAreaObjects(aPelrazoRoomList, levelElevation, isOnlyExportRoomWithGUID, isAreaBRARequired, isAreaBTARequired, isAreaNTARequired, isProjectNorth);

                transGetParameters.Dispose();
            }
            finally
            {
                if (transGetParameters != null) transGetParameters.Dispose();
            }

            return aPelrazoRoomList;
        }

        /// <summary>
        /// Finds the Area elements at the given level elevation and copies each one's boundary into
        /// the room named by the area's stored room id. Only rooms already in the list can match,
        /// so rooms dropped by the GUID filter get no area polygons, and a kind is filled only when
        /// its flag is set.
        /// </summary>
        private void AddPolygonsOfAreaObjects(List<ACRoom> pRoomsList, double levelElevation, bool isOnlyExportRoomWithGUID, bool isAreaBRARequired, bool isAreaBTARequired, bool isAreaNTARequired, bool isProjectNorth)
        {
            List<Area> areasList = ACHelper.GetAllAreasForLevelElevation(levelElevation);

            foreach (Area area in areasList)
            {
                // The area kind and the linked room id are read from data stored on the Area
                // element under the ACHelper keys; the room id is compared as text with the id
                // string saved in IdRevit.
                string areaName = ACHelper.GetStoredDataInElement(area, ACHelper.kAreaType);

                string storedAreaRoomId = ACHelper.GetStoredDataInElement(area, ACHelper.kRoomId);
                ACRoom aRoom = pRoomsList.FirstOrDefault(r => r.IdRevit == storedAreaRoomId);
                if (aRoom == null)
                {
                    // Area is not handled in this space/room, go to next Area.
                    continue;
                }

                if (isOnlyExportRoomWithGUID)
                {
                    if (aRoom.GUID == null || aRoom.GUID == "")
                    {
                        continue;
                    }
                }

                // Each area fills at most one kind because of the continue statements; if two
                // areas of the same kind point at one room, the later one in the list replaces the
                // earlier polygons.
                if (areaName == ACHelper.kAreaTypeBRA && isAreaBRARequired)
                {
                    aRoom.PolygonCollectionBRA = GetBoundaryPolygons(area, isProjectNorth);
                    continue;
                }

                if (areaName == ACHelper.kAreaTypeBTA && isAreaBTARequired)
                {
                    aRoom.PolygonCollectionBTA = GetBoundaryPolygons(area, isProjectNorth);
                    continue;
                }

                if (areaName == ACHelper.kAreaTypeNTA && isAreaNTARequired)
                {
                    aRoom.PolygonCollectionNTA = GetBoundaryPolygons(area, isProjectNorth);
                    continue;
                }
            }
        }

        /// <summary>
        /// Collects the areas whose location point lies in the given room by asking the document
        /// which room holds each point and comparing ids; areas without a location, or whose point
        /// lies in no room, are skipped.
        /// </summary>
        private List<Area> GetAreaPolygonsOfRoom(Room pRevitRoom, List<Area> pAreasListExistingInModel)
        {
            List<Area> areasListOfRoom = new List<Area>();

            // Find if Area is dependant within the space/room!!!!
            foreach (Area area in pAreasListExistingInModel)
            {
                if (area.Location != null)
                {
                    XYZ pointOfArea = (area.Location as LocationPoint).Point;
                    Room roomOfArea = ACApplication.Document.GetRoomAtPoint(pointOfArea);
                    if (roomOfArea != null)
                    {
                        if (roomOfArea.Id == pRevitRoom.Id)
                        {
                            areasListOfRoom.Add(area);
                        }
                    }
                }
            }

            return areasListOfRoom;
        }

        #region Revit Polygons GetBoundary
        /// <summary>
        /// Builds polygons in millimetres from the element's boundary loops measured at the finish
        /// faces. The first loop becomes a polygon's vertices, and each later loop is added as an
        /// Interference on the last polygon, so a room with one hole gives one polygon carrying one
        /// interference.
        /// </summary>
        private Galberix.Fi2express.PolygonCollection GetBoundaryPolygons(SpatialElement pSpatialElement, bool isProjectNorth)
        {
            Galberix.Fi2express.PolygonCollection revitPolygonCollection = new Galberix.Fi2express.PolygonCollection();

            SpatialElementBoundaryOptions boundOptions = new SpatialElementBoundaryOptions();
            boundOptions.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;
            IList<IList<BoundarySegment>> boundSegments = pSpatialElement.GetBoundarySegments(boundOptions);

            List<ElementId> elementIdList = new List<ElementId>();

            // The element's own level is the reference here; it must not be null, since its
            // Elevation is read for every segment that passes the checks below.
            Level levelSpatialElement = ACVersionHandler.GetLevel(pSpatialElement);
            bool isParentPolygon = true;
            foreach (IList<BoundarySegment> segment in boundSegments)
            {
                //Get all the points last to display
                List<XYZ> revitConvertedPointsList = new List<XYZ>();
                foreach (BoundarySegment aRevitBoundarySegment in segment)
                {
                    Element boundElem = aRevitBoundarySegment.Element;

                    Curve currentCurve = aRevitBoundarySegment.Curve;
                    Level levelBoundSegment = ACVersionHandler.GetLevel(boundElem);

                    // Segments are kept only when their bounding element has a level at exactly
                    // the same elevation as this element's level; segments with no element or no
                    // level add no points.
                    if (boundElem != null && levelBoundSegment != null)
                    {
                        //Check level heights 
                        if (levelBoundSegment.Elevation == levelSpatialElement.Elevation)
                        {
                            if (!elementIdList.Contains(boundElem.Id))
                            {
                                // Handle curves
                                IList<XYZ> curPoints = currentCurve.Tessellate();

                                //Fix feet to mm
                                foreach (var pointFeet in curPoints)
                                {
                                    XYZ point = pointFeet;
                                    // Each point from Curve.Tessellate is converted from feet to
                                    // millimetres on all three axes; an arc gives several points,
                                    // a straight line only its two ends.
                                    XYZ pointMM = new XYZ(point.X.FeetToMillimeter(), point.Y.FeetToMillimeter(), point.Z.FeetToMillimeter());
                                    // Neighbouring segments share end points, so near-equal points
                                    // are added once: segments (0,0)-(10,0) and (10,0)-(10,5) give
                                    // three vertices, not four. The check covers the whole loop,
                                    // so the closing point that repeats the first one is dropped
                                    // too.
                                    if (!IsPointExist(revitConvertedPointsList, pointMM))
                                    {
                                        revitConvertedPointsList.Add(pointMM);
                                    }
                                }
                            } //if (!elementIdList.Contains(boundElem.Id))
                        } //if (levelBoundSegment.Elevation == levelSpatialElement.Elevation)
                    }//if (boundElem != null && levelBoundSegment != null)
                }//foreach (BoundarySegment aRevitBoundarySegment in segment)

                // A loop that kept no points adds nothing, but it still counts as the first loop.
                if (revitConvertedPointsList.Count > 0)
                {
                    // an inner loop (a hole) goes into the polygon of the outer loop
                    Galberix.Fi2express.Polygon aPolygon = isParentPolygon || revitPolygonCollection.Count == 0 ? new Galberix.Fi2express.Polygon() : revitPolygonCollection[revitPolygonCollection.Count - 1];
                    Galberix.Fi2express.VertexCollection vertexCollection = new Galberix.Fi2express.VertexCollection();
                    foreach (var pointMM in revitConvertedPointsList)
                    {
                        XYZ point = pointMM;
                        vertexCollection.Add(point.GetVertex());
                    }

                    if (isParentPolygon)
                    {
                        aPolygon.Vertices = vertexCollection;
                    }
                    else
                    {
                        Interference interference = new Galberix.Fi2express.Interference();
                        interference.Vertices = vertexCollection;
                        aPolygon.Interferences.Add(interference);
                    }

                    // Contains stops the outer polygon from being added a second time when a hole
                    // is attached to it.
                    if (!revitPolygonCollection.Contains(aPolygon))
                        revitPolygonCollection.Add(aPolygon);
                }

                // From here on, every loop is handled as a hole of the last polygon.
                isParentPolygon = false;
            }//foreach (IList<BoundarySegment> segment in boundSegments)

            return revitPolygonCollection;
        }

        private bool IsPointExist(List<XYZ> pPointsList, XYZ pPoint)
        {
            // IsAlmostEqualTo uses Revit's fixed tolerance, applied here to coordinates already in
            // millimetres.
            return pPointsList.Exists(p=>p.IsAlmostEqualTo(pPoint));
        }

        #endregion


        //-->Methods for reading values from the model of project
        public void UpdateParametersValuesOfProjectInfoFromModel(List<ACParameterInfo> pParametersInfoList)
        {
            // Copies the current model values back into the list items with AsString; entries with
            // no matching parameter keep their previous value.
            ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
            Parameter parameter = null;

            foreach (ACParameterInfo pParameterInfo in pParametersInfoList)
            {
                parameter = ACVersionHandler.GetParameterUsingName(projectInfo, pParameterInfo.ParameterName);
                if (parameter != null)
                {
                    pParameterInfo.ParameterValue = parameter.AsString();
                }
            }
        }
        /// <summary>
        /// Single-item form of the method above, with the same name lookup and the same rule for
        /// missing parameters.
        /// </summary>
        public void UpdateParameterValueOfProjectInfoFromModel(ACParameterInfo pParameterInfo)
        {
            ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
            Parameter parameter = null;

            parameter = ACVersionHandler.GetParameterUsingName(projectInfo, pParameterInfo.ParameterName);
            if (parameter != null)
            {
                pParameterInfo.ParameterValue = parameter.AsString();
            }
        }
        //<--



        //-->Methods for binding shared parameters on each category: Model, rooms, ...
        private DefinitionGroup CreateParametersFileAndGroupIfDoesNotExist()
        {
            // An empty shared parameter file is created in the add-in folder when none exists, so
            // the application has a file to open.
            string dllPath = ACHelper.GetDllPath();
            string filePath = Path.Combine(dllPath, _kSharedParametersFileName);
            
            if (!File.Exists(filePath))
            {
                FileStream fileStream = File.Create(filePath);
                fileStream.Close();
            }

            // SharedParametersFilename is an application-wide setting, so it changes the shared
            // parameter file for the whole Revit session, not only for this document.
            Document.Application.SharedParametersFilename = filePath;
            DefinitionFile definitionFile = Document.Application.OpenSharedParameterFile();

            // The group is reused when present and created otherwise, so repeated calls share one
            // group.
            DefinitionGroup dGroup = definitionFile.Groups.get_Item(_kSharedParametersGroupName);
            if (dGroup == null)
            {
                dGroup = definitionFile.Groups.Create(_kSharedParametersGroupName);
            }

            if(dGroup == null)
            {
                throw new Exception("Error while getting shared parameters group '" + _kSharedParametersGroupName + "'");
            }

            return dGroup;
        }
        private Definition CreateOrGetParameterDefinition(ACParameterInfo pParameterInfo, Document pDocument)
        {
            // Lookup is by name within the group, so an existing definition is returned as it is,
            // even if pParameterInfo describes a different type.
            Definition dParameterDefinition = DefinitionGroupParameters.Definitions.get_Item(pParameterInfo.ParameterName);
            if (dParameterDefinition == null)
            {
                dParameterDefinition = ACVersionHandler.CreateDefinition(DefinitionGroupParameters, pParameterInfo);
            }

            if (dParameterDefinition == null)
            {
                throw new Exception("Error while creating shared parameter '" + pParameterInfo.ParameterName + "'");
            }

            return dParameterDefinition;
        }
        private void AddParametersToCategory(List<ACParameterInfo> pParametersInfoList, BuiltInCategory builtInCategory)
        {
            // Reopening the file and group on every call makes sure DefinitionGroupParameters is
            // set before CreateOrGetParameterDefinition uses it.
            DefinitionGroupParameters = CreateParametersFileAndGroupIfDoesNotExist();

            using (Transaction t = new Transaction(ACApplication.Document, "Add Parameters"))
            {
                t.Start();

                // Every parameter in the list is bound as an instance parameter to this one
                // category.
                CategorySet categorySet = Document.Application.Create.NewCategorySet();
                Category category = Document.Settings.Categories.get_Item(builtInCategory);
                categorySet.Insert(category);

                foreach (ACParameterInfo pParameterInfo in pParametersInfoList)
                {
                    InstanceBinding instanceBinding = Document.Application.Create.NewInstanceBinding(categorySet);
                    Definition dParameterDefinition = CreateOrGetParameterDefinition(pParameterInfo, Document);
                    // Insert returns false when the definition is already bound; the result is not
                    // checked, so an existing binding stays as it was.
                    Document.ParameterBindings.Insert(dParameterDefinition, instanceBinding, pParameterInfo.ParameterGroup);
                }

                // If any definition throws first, control leaves the using block before Commit,
                // and disposal rolls back the bindings made so far.
                t.Commit();
            }
        }
    }
}
