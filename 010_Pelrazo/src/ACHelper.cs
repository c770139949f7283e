/*
 * Reads, writes and acts on tags that the Revit add-in keeps in an extensible-storage schema, and
 * uses them to create, update and delete areas and area boundary lines built from rooms. The area
 * type (BRA, BTA or NTA) comes from the static CurrentCommand. Each area created here is tagged
 * with that type, its area plan's name and its source room's id, so later deletes and updates can
 * find only what one command produced. Room parameters named in the loaded XmlParameters list are
 * added to rooms when missing and then filled from the matching area's Area value. Callers must
 * set CurrentCommand and XmlParameters before using the create, update and delete methods. The
 * creation loop reports to the optional progress form and stops when IsCancelledOperation is set.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.Architecture;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Revit.UI.Selection;
using System;
using System.IO;
using System.Reflection;
using System.Collections.Specialized;
using Pelrazo.Classes;
using System.Xml.Serialization;
using Autodesk.Revit.UI;

namespace Pelrazo
{

    /// <summary>
    /// Static holder for the add-in's shared state (current command, XML parameter list, progress
    /// form, cancel flag) and the helpers that read it. Every member is static, so a value set
    /// during one command stays until something overwrites it.
    /// </summary>
    public static class ACHelper
    {
        /// <summary>
        /// Caption of every message box shown by the Show* methods. It also prefixes the exception
        /// text and the area-type name in the conflicting-plan warning.
        /// </summary>
        public static string ProjectName = "SIS Areor";

        /// <summary>
        /// Name used to find the storage schema through Schema.ListSchemas. It must match the name
        /// given to the SchemaBuilder in StoreDataInElement, otherwise every read returns null.
        /// </summary>
        private static string kSchemaNamePELRAZO_AREA = "PELRAZO_AREA";
        /// <summary>
        /// Identity given to the schema when StoreDataInElement first builds it. Lookups in this
        /// class go by schema name, not by this GUID.
        /// </summary>
        private static string kSchemaGuidPELRAZO_AREA = "8bf7efa4-6861-4f64-a40e-3ea976eed9d6"; 
        /// <summary>
        /// Field names in the schema. The area type field holds one of the AREA_TYPE_* strings, the
        /// view plan field holds the area plan's Name, and the room field holds the source room's
        /// ElementId as text.
        /// </summary>
        public static string kAreaType = "AREA_TYPE";
        public static string kViewPlan = "VIEW_PLAN";
        public static string kRoomId = "ROOM_ID";

        /// <summary>
        /// Stored values of the area type field. GetAreaType maps each one back to the enum;
        /// kAreaTypeNone, like any unknown or null value, maps to AreaType.None.
        /// </summary>
        private static string kAreaTypeBRA = "AREA_TYPE_BRA";
        private static string kAreaTypeBTA = "AREA_TYPE_BTA";
        private static string kAreaTypeNTA = "AREA_TYPE_NTA";
        private static string kAreaTypeNone = "AREA_TYPE_NONE";
        /// <summary>
        /// Field name, plus the value written into it on a level once areas have been created for
        /// that level. EmptyLevelOrFloorStoredInfoToBlank writes an empty string instead. The two
        /// strings are equal, one serving as the key and the other as the value.
        /// </summary>
        private static string kSISAreaExist = "SISAREA_EXIST";
        private static string kSISAreaExistValue = "SISAREA_EXIST";

        /// <summary>
        /// Upper-cased TitleType values looked up in the XML parameter list to find the title of
        /// the room parameter that receives each kind of area.
        /// </summary>
        public static string kTitleTypeUpperAreaBRA = "AREABRA";
        public static string kTitleTypeUpperAreaBTA = "AREABTA";
        public static string kTitleTypeUpperAreaNTA = "AREANTA";
        /// <summary>
        /// Upper-cased category that an XML parameter entry must have to count as a room parameter
        /// in GetXmlParameterName and CreateAreaParametersToAllRooms.
        /// </summary>
        public static string kCategoryUpperRooms = "ROOMS";

        /// <summary>
        /// CreateAreasOnRoomsInViewPlan checks this after each progress step, but only when both
        /// the progress form and the dialog info are present. When it is set, that method returns
        /// the count reached so far.
        /// </summary>
        public static bool IsCancelledOperation { get; set; }
        public static Dictionary<ElementId, ACWallInfo> AllWallsDictionary { get; set; }
        public static ACSettings Settings { get; set; }
        public static FrmProgressBar FrmProgressBar { get; set; }
        public static ACProgressDialogInfo ProgressDialogInfo { get; set; }
        /// <summary>
        /// Parameter definitions loaded from XML. GetXmlParameterName,
        /// CreateAreaParametersToAllRooms and AssignAreaParamValuesToRooms read this without a null
        /// check, so it must be set first.
        /// </summary>
        public static ACXmlParameters XmlParameters { get; set; }
        /// <summary>
        /// Area type the current run works on. It selects the stored tags, the room parameter names
        /// and what the delete methods remove.
        /// </summary>
        public static Command CurrentCommand { get; set; }
        /// <summary>
        /// 1500 millimetres, converted to feet, which is Revit's internal length unit.
        /// </summary>
        public static double OpeningWidthToConsiderForArea = ACExtensions.MillimeterToFeet(1500);
        /// <summary>
        /// Kept as the raw number 1500, not converted to feet like the opening width above.
        /// </summary>
        public static double WallMinLengthReqdForExtraLengthLine = 1500;

        #region Show Message

        /// <summary>
        /// Blocking OK box with the information icon, titled with ProjectName.
        /// </summary>
        public static void ShowInformation(string message)
        {
            MessageBox.Show(message, ProjectName, MessageBoxButtons.OK, 
                MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// Joins the exception's message and its stack trace into one text, so both appear in the
        /// same box.
        /// </summary>
        public static void ShowExceptionInfo(Exception pException)
        {
            string message = ProjectName + " exception Error: \n" + pException.Message +
                "\n\nTechnical Info:\n" + pException.StackTrace;
            MessageBox.Show(message, ProjectName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// The Hand icon is the Windows Forms error symbol.
        /// </summary>
        public static void ShowError(string message)
        {
            MessageBox.Show(message, ProjectName, MessageBoxButtons.OK,
              MessageBoxIcon.Hand);
        }

        /// <summary>
        /// Shows exactly the same box as ShowExclamation below.
        /// </summary>
        public static void ShowWarning(string message)
        {
            MessageBox.Show(message, ProjectName, MessageBoxButtons.OK,
              MessageBoxIcon.Exclamation);
        }

        public static void ShowExclamation(string message)
        {
            MessageBox.Show(message, ProjectName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Returns either DialogResult.Yes or DialogResult.No.
        /// </summary>
        public static DialogResult ShowQuestionWithYesNo(string message)
        {
            return MessageBox.Show(message, ProjectName, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
        }

        #endregion

        /// <summary>
        /// Keeps only model lines and model arcs whose level ACVersionHandler.GetLevel can resolve.
        /// Other curve elements, such as detail lines, and curves with no level are dropped. The
        /// delete methods filter this list further by category.
        /// </summary>
        public static List<CurveElement> GetAllModelCurveElements(Document pDocument)
        {
            FilteredElementCollector fc = new FilteredElementCollector(pDocument);
            List<Element> elementsList = fc.OfClass(typeof(CurveElement)).ToList();
            List<CurveElement> curveElementsList = elementsList
                .Select(e => new { e, pLevel = ACVersionHandler.GetLevel(e) })
                .Where(e => (e.e is ModelLine || e.e is ModelArc) && e.pLevel != null)
                .Select(e => e.e as CurveElement)
                .ToList();
            return curveElementsList;
        }

        /// <summary>
        /// Returns every Level in the document, in collector order and unsorted.
        /// </summary>
        public static List<Level> GetAllLevels(Document pDocument)
        {
            FilteredElementCollector fc = new FilteredElementCollector(pDocument);
            var elementsList = fc.OfClass(typeof(Level)).ToList();
            var levelsList = elementsList
                .Where(e => e as Level != null)
                .Select(e => e as Level).ToList();
            return levelsList;
        }

        /// <summary>
        /// Matches rooms by exact double equality between their level's elevation and
        /// levelElevation. Rooms on any level at that elevation are included, whatever the level's
        /// name. Rooms whose level cannot be resolved are skipped.
        /// </summary>
        public static List<Room> GetAllRoomsForLevelElevation(Document pDocument, double levelElevation)
        {
            FilteredElementCollector fc = new FilteredElementCollector(pDocument);
            List<Element> elementsList = fc.OfClass(typeof(SpatialElement)).ToList();
            List<Room> roomsList = elementsList
                .Select(e => new { e, pLevel = ACVersionHandler.GetLevel(e) })
                .Where(e => e.e is Room && e.pLevel != null && e.pLevel.Elevation == levelElevation)
                .Select(e => e.e as Room)
                .ToList();
            return roomsList;
        }

        /// <summary>
        /// Uses the same elevation match as the room query, but always reads ACApplication.Document
        /// rather than a passed-in document.
        /// </summary>
        public static List<Area> GetAllAreasForLevelElevation(double levelElevation)
        {
            FilteredElementCollector fc = new FilteredElementCollector(ACApplication.Document);
            List<Element> elementsList = fc.OfClass(typeof(SpatialElement)).ToList();
            List<Area> areasList = elementsList
                .Select(e => new { e, pLevel = ACVersionHandler.GetLevel(e) })
                .Where(e => e.e is Area && e.pLevel != null && e.pLevel.Elevation == levelElevation)
                .Select(e => e.e as Area)
                .ToList();
            return areasList;
        }

        /// <summary>
        /// Keeps only plan views whose ViewType is AreaPlan. Floor plans and ceiling plans are
        /// excluded.
        /// </summary>
        public static List<ViewPlan> GetAllViewPlans(Document pDocument)
        {
            FilteredElementCollector fc = new FilteredElementCollector(pDocument);
            var elementsList = fc.OfClass(typeof(ViewPlan)).ToList();
            var viewPlansList = elementsList
                .Select(e => new { e, pViewPlan = e as ViewPlan})
                .Where(e => e.e != null && e.pViewPlan.ViewType == ViewType.AreaPlan)
                .Select(e => e.pViewPlan)
                .ToList();
            return viewPlansList;
        }

        /// <summary>
        /// Matches by level Name rather than elevation. Areas on another level that happens to
        /// share the elevation are not returned.
        /// </summary>
        public static List<Area> GetAllAreasInLevel(Document pDocument, string levelName)
        {
            FilteredElementCollector fc = new FilteredElementCollector(pDocument);
            List<Element> elementsList = fc.OfClass(typeof(SpatialElement)).ToList();
            List<Area> areasList = elementsList
                .Select(e => new { e, pLevel = ACVersionHandler.GetLevel(e) })
                .Where(e => e.e is Area && e.pLevel != null && e.pLevel.Name == levelName)
                .Select(e => e.e as Area)
                .ToList();

            return areasList;
        }

        /// <summary>
        /// Returns walls whose level elevation equals levelElevation exactly.
        /// </summary>
        public static List<Wall> GetAllWalls(Document pDocument, double levelElevation)
        {
            FilteredElementCollector fc = new FilteredElementCollector(pDocument);
            List<Element> elementsList = fc.OfClass(typeof(Wall)).ToList();
            List<Wall> wallsList = elementsList
                .Select(e => new { e, pLevel = ACVersionHandler.GetLevel(e) })
                .Where(e => e.e is Wall && e.pLevel.Elevation == levelElevation)
                .Select(e => e.e as Wall)
                .ToList();
            return wallsList;
        }

        /// <summary>
        /// Picks family instances whose category display name contains "Column", so any category
        /// with that word in its name is included.
        /// </summary>
        public static List<FamilyInstance> GetAllFamilyInstanceColumns(Document pDocument)
        {
            FilteredElementCollector fc = new FilteredElementCollector(pDocument);
            var elementsList = fc.OfClass(typeof(FamilyInstance)).ToList();
            var columnsList = elementsList
                .Select(e => new { e, f = e as FamilyInstance })
                .Where(e => e.f.Category.Name.Contains("Column"))
                .Select(e => e.e as FamilyInstance)
                .ToList();
            return columnsList;
        }

        /// <summary>
        /// Reads the stored area type tag and maps it to the enum. An element with no tag, or with
        /// AREA_TYPE_NONE, yields AreaType.None.
        /// </summary>
        public static AreaType GetAreaTypeFromElement(Element pElement)
        {
            // get area type string from element
            string areaType = GetStoredDataInElement(pElement, kAreaType);
            AreaType areaTypeEnum = GetAreaType(areaType);
            return areaTypeEnum;
        }

        /// <summary>
        /// Returns the area plan name stored on the element. Returns null when the schema is not
        /// registered or the element carries no entity of it.
        /// </summary>
        public static string GetViewPlanNameFromElement(Element pElement)
        {
            string viewPlan = GetStoredDataInElement(pElement, kViewPlan);
            return viewPlan;
        }

        /// <summary>
        /// Command.None, and any other command, maps to AreaType.None.
        /// </summary>
        public static AreaType GetAreaType(Command command)
        {
            AreaType areaType = AreaType.None;
            switch (command)
            {
                case Command.BRA:
                    areaType = AreaType.BRA;
                    break;
                case Command.BTA:
                    areaType = AreaType.BTA;
                    break;
                case Command.NTA:
                    areaType = AreaType.NTA;
                    break;
            }
            return areaType;
        }

        /// <summary>
        /// Example: "AREA_TYPE_BTA" gives AreaType.BTA, while null, "" and "AREA_TYPE_NONE" all
        /// give AreaType.None. The comparison is case-sensitive.
        /// </summary>
        public static AreaType GetAreaType(string areaTypeValue)
        {
            AreaType areaType = AreaType.None;
            if (areaTypeValue == kAreaTypeBRA)
            {
                areaType = AreaType.BRA;
            }
            else if (areaTypeValue == kAreaTypeBTA)
            {
                areaType = AreaType.BTA;
            }
            else if (areaTypeValue == kAreaTypeNTA)
            {
                areaType = AreaType.NTA;
            }
            return areaType;
        }

        /// <summary>
        /// Commands other than BRA, BTA and NTA give an empty string. CreateAreasOnRoomsInViewPlan
        /// stores that string as-is, while AssignAreaParamValuesToRooms tags areas only when it is
        /// non-empty.
        /// </summary>
        public static string GetAreaTypeString(Command command)
        {
            string areaType = "";
            switch (command)
            {
                case Command.BRA:
                    areaType = kAreaTypeBRA;
                    break;
                case Command.BTA:
                    areaType = kAreaTypeBTA;
                    break;
                case Command.NTA:
                    areaType = kAreaTypeNTA;
                    break;
            }
            return areaType;
        }

        /// <summary>
        /// Inverse of GetAreaType(string) for the three real types. AreaType.None gives "" rather
        /// than kAreaTypeNone.
        /// </summary>
        public static string GetAreaTypeString(AreaType areaType)
        {
            string areaTypeValue = "";
            switch (areaType)
            {
                case AreaType.BRA:
                    areaTypeValue = kAreaTypeBRA;
                    break;
                case AreaType.BTA:
                    areaTypeValue = kAreaTypeBTA;
                    break;
                case AreaType.NTA:
                    areaTypeValue = kAreaTypeNTA;
                    break;
            }
            return areaTypeValue;
        }

        /// <summary>
        /// Looks the schema up by name among all schemas loaded in the session. Returns null when
        /// the schema is not registered or the element has no entity of it.
        /// </summary>
        public static string GetStoredDataInElement(Element pElement, string fieldName)
        {
            IList<Schema> schemas = Schema.ListSchemas();
            Schema schema = schemas.FirstOrDefault(s => s.SchemaName.Equals(kSchemaNamePELRAZO_AREA));
            if (schema != null)
            {
                Entity entity = pElement.GetEntity(schema);
                if (entity.IsValid())
                {
                    string data = entity.Get<string>(schema.GetField(fieldName));
                    return data;
                }
            }
            return null;
        }

        /// <summary>
        /// Fills the passed collection in place, overwriting each key's value with the stored
        /// string, and returns that same instance. Returns null and leaves the collection untouched
        /// when there is no schema or no entity.
        /// </summary>
        public static NameValueCollection GetStoredDataInElement(Element pElement, NameValueCollection pNamesValuesCollection)
        {
            IList<Schema> schemas = Schema.ListSchemas();
            Schema schema = schemas.FirstOrDefault(s => s.SchemaName.Equals(kSchemaNamePELRAZO_AREA));
            if (schema != null)
            {
                Entity entity = pElement.GetEntity(schema);
                if (entity.IsValid())
                {
                    foreach (string fieldName in pNamesValuesCollection.AllKeys)
                    {
                        string data = entity.Get<string>(schema.GetField(fieldName));
                        pNamesValuesCollection[fieldName] = data;
                    }
                    return pNamesValuesCollection;
                }
            }
            return null;
        }

        /// <summary>
        /// Writes the given field values onto the element and builds the schema on first use. This
        /// changes the document, so a Revit transaction must already be open.
        /// </summary>
        public static void StoreDataInElement(Element pElement, NameValueCollection pNamesValuesCollection)
        {
            IList<Schema> schemas = Schema.ListSchemas();
            Schema schema = schemas.FirstOrDefault(s => s.SchemaName.Equals(kSchemaNamePELRAZO_AREA));
            // Once Finish has registered the schema, later calls find it by name and skip this
            // block.
            if (schema == null)
            {
                SchemaBuilder schemaBuilder = new SchemaBuilder(new Guid(kSchemaGuidPELRAZO_AREA));
                schemaBuilder.SetReadAccessLevel(AccessLevel.Public);
                // Anyone can read these fields, but only an add-in whose vendor id matches "LABS"
                // can write them.
                schemaBuilder.SetWriteAccessLevel(AccessLevel.Vendor);
                schemaBuilder.SetVendorId("LABS");
                schemaBuilder.SetSchemaName(kSchemaNamePELRAZO_AREA);
                schemaBuilder.AddSimpleField(kAreaType, typeof(string));
                schemaBuilder.AddSimpleField(kViewPlan, typeof(string));
                schemaBuilder.AddSimpleField(kRoomId, typeof(string));
                schemaBuilder.AddSimpleField(kSISAreaExist, typeof(string));
                schema = schemaBuilder.Finish();
            }
            // A fresh entity is filled from the collection and then replaces any entity of this
            // schema already on the element, so fields missing from the collection are not carried
            // over. For example, EmptyAreaPlanStoredInfoToBlank passes only the area type, so a
            // plan keeps no other previously stored field.
            Entity entity = new Entity(schema);
            try
            {
                // If setting a field throws, the loop stops at that key and the remaining keys are
                // not written. The entity holding the fields set so far is still attached below.
                foreach (string fieldName in pNamesValuesCollection.Keys)
                {
                    string data = pNamesValuesCollection[fieldName];
                    Field pField = schema.GetField(fieldName);
                    entity.Set<string>(pField, data);
                }
            }
            catch
            { }
            pElement.SetEntity(entity);
        }
                
        /// <summary>
        /// Marks an area plan as holding no area type. AREA_TYPE_NONE maps back to AreaType.None,
        /// so IsValidActiveViewShowDialog no longer blocks another command on this plan.
        /// </summary>
        public static void EmptyAreaPlanStoredInfoToBlank(ViewPlan pAreaPlan)
        {
            var namesValues = new NameValueCollection();
            namesValues.Add(kAreaType, kAreaTypeNone);
            StoreDataInElement(pAreaPlan, namesValues);
        }

        /// <summary>
        /// Clears the level's marker by writing an empty string. This is the counterpart of the
        /// SISAREA_EXIST value that CreateAreasOnRoomsInViewPlan stores.
        /// </summary>
        public static void EmptyLevelOrFloorStoredInfoToBlank(Level pLevel)
        {
            var namesValues = new NameValueCollection();
            namesValues.Add(kSISAreaExist, "");
            StoreDataInElement(pLevel, namesValues);
        }

        /// <summary>
        /// Returns the folder of the assembly that contains this code.
        /// </summary>
        public static string GetDllPath()
        {
            return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        }
        
        /// <summary>
        /// Command.None, and any unlisted value, keeps the fallback "Pelrazo Area". For BRA, BTA
        /// and NTA the name comes from the XML list, and a missing entry there gives "" rather than
        /// the fallback.
        /// </summary>
        public static string GetParameterAreaNameForCommand(Command command)
        {
            string areaParamName = "Pelrazo Area";
            switch (command)
            {
                case Command.None:
                    break;
                case Command.BRA:
                    areaParamName = GetXmlParameterName(kTitleTypeUpperAreaBRA);
                    break;
                case Command.BTA:
                    areaParamName = GetXmlParameterName(kTitleTypeUpperAreaBTA);
                    break;
                case Command.NTA:
                    areaParamName = GetXmlParameterName(kTitleTypeUpperAreaNTA);
                    break;
                default:
                    break;
            }
            return areaParamName;
        }

        /// <summary>
        /// Takes the first entry whose upper-cased Category is "ROOMS" and whose upper-cased
        /// TitleType equals titleTypeUpper. For example, TitleType "AreaBta" matches "AREABTA".
        /// Returns "" when nothing matches.
        /// </summary>
        public static string GetXmlParameterName(string titleTypeUpper)
        {
            var queryAreaBtaXmlParam = XmlParameters.XmlParametersList
                .Where(xp => xp.Category.ToUpper() == kCategoryUpperRooms && xp.TitleType.ToUpper() == titleTypeUpper);
            var xmlParameter = queryAreaBtaXmlParam.FirstOrDefault();
            return xmlParameter != null ? xmlParameter.Title : "";
        }

        /// <summary>
        /// Inverse of GetAreaType(Command); AreaType.None gives Command.None.
        /// </summary>
        public static Command GetCommandFromAreaType(AreaType areaType)
        {
            Command command = Command.None;
            switch (areaType)
            {
                case AreaType.None:
                    break;
                case AreaType.BRA:
                    command = Command.BRA;
                    break;
                case AreaType.BTA:
                    command = Command.BTA;
                    break;
                case AreaType.NTA:
                    command = Command.NTA;
                    break;
                default:
                    break;
            }
            return command;
        }

        /// <summary>
        /// Prompts the user to pick one element in the active UI document. If the user cancels the
        /// pick, the exception from PickObject is not caught here.
        /// </summary>
        public static Element GetSelectedElement()
        {
            Reference reference = ACApplication.UIDocument.Selection.PickObject(ObjectType.Element,
                "Please select an element");
            return ACApplication.Document.GetElement(reference);
        }

        /// <summary>
        /// Uses the parameter name that belongs to CurrentCommand, so the command must be set
        /// before this is called.
        /// </summary>
        public static void UpdateAreaParameterToRoomFromCurrentCommand(Room pRoom, Area pArea)
        {
            string paramName = ACHelper.GetParameterAreaNameForCommand(ACHelper.CurrentCommand);
            UpdateAreaParameterToRoom(pRoom, pArea, paramName);
        }

        /// <summary>
        /// Copies the area's Area value as formatted text through SetValueString, which parses it
        /// in the document's display units. Nothing happens when the room lacks the named parameter
        /// or the area lacks "Area". Any exception during the copy becomes an information box
        /// naming the room number.
        /// </summary>
        public static void UpdateAreaParameterToRoom(Room pRoom, Area pArea, string parameterName)
        {
            Parameter parameterRoom = ACVersionHandler.GetParameterUsingName(pRoom, parameterName);
            if (parameterRoom != null)
            {
                try
                {
                    Parameter paramArea = ACVersionHandler.GetParameterUsingName(pArea, "Area");
                    if (paramArea != null)
                    {
                        parameterRoom.SetValueString(paramArea.AsValueString());
                    }
                }
                catch
                {
                    ShowInformation("'" + parameterName + "' was unable to update to room number: " + pRoom.Number);
                }
            }
        }

        /// <summary>
        /// Deletes area boundary lines on the named level that are tagged with CurrentCommand's
        /// area type. Untagged lines read as AreaType.None and are never deleted, and Command.None
        /// deletes nothing. The list is built before the loop, so deleting inside it does not
        /// disturb the enumeration.
        /// </summary>
        public static void DeleteModelCurveElements(string levelName)
        {
            List<CurveElement> curveElementsList = GetAllModelCurveElements(ACApplication.Document);
            foreach (CurveElement curveElement in curveElementsList)
            {
                var level = ACVersionHandler.GetLevel(curveElement);
                // Compares against the category's display name, "<Area Boundary>".
                if (curveElement.Category.Name == "<Area Boundary>" && level.Name == levelName)
                {
                    AreaType areaType = GetAreaTypeFromElement(curveElement);
                    bool deleteCurveElement = false;
                    switch (ACHelper.CurrentCommand)
                    {
                        case Command.BRA:
                            deleteCurveElement = areaType == AreaType.BRA;
                            break;
                        case Command.BTA:
                            deleteCurveElement = areaType == AreaType.BTA;
                            break;
                        case Command.NTA:
                            deleteCurveElement = areaType == AreaType.NTA;
                            break;
                        default:
                            break;
                    }
                    if (deleteCurveElement)
                    {
                        ACApplication.Document.Delete(curveElement.Id);
                    }
                }
            }
        }

        /// <summary>
        /// Same as the overload above, but a line is deleted only when its stored view plan name
        /// also equals currentViewPlanName. Boundaries of the same type drawn in another area plan
        /// on that level survive.
        /// </summary>
        public static void DeleteModelCurveElements(string levelName, string currentViewPlanName)
        {
            List<CurveElement> curveElementsList = GetAllModelCurveElements(ACApplication.Document);
            foreach (CurveElement curveElement in curveElementsList)
            {
                var level = ACVersionHandler.GetLevel(curveElement);
                if (curveElement.Category.Name == "<Area Boundary>" && level.Name == levelName)
                {
                    AreaType areaType = GetAreaTypeFromElement(curveElement);
                    var viewPlanName = GetViewPlanNameFromElement(curveElement);
                    bool deleteCurveElement = false;
                    switch (ACHelper.CurrentCommand)
                    {
                        case Command.BRA:
                            deleteCurveElement = areaType == AreaType.BRA && viewPlanName == currentViewPlanName;
                            break;
                        case Command.BTA:
                            deleteCurveElement = areaType == AreaType.BTA && viewPlanName == currentViewPlanName;
                            break;
                        case Command.NTA:
                            deleteCurveElement = areaType == AreaType.NTA && viewPlanName == currentViewPlanName;
                            break;
                        default:
                            break;
                    }
                    if (deleteCurveElement)
                    {
                        ACApplication.Document.Delete(curveElement.Id);
                    }
                }
            }
        }

        /// <summary>
        /// Deletes the named level's areas tagged with CurrentCommand's type. Untagged areas are
        /// kept, and Command.None deletes nothing.
        /// </summary>
        public static void DeleteAreaElements(string levelName)
        {
            List<Area> areasInLevel = GetAllAreasInLevel(ACApplication.Document, levelName);
            foreach (Area area in areasInLevel)
            {
                AreaType areaType = GetAreaTypeFromElement(area);
                bool deleteElement = false;
                switch (ACHelper.CurrentCommand)
                {
                    case Command.BRA:
                        deleteElement = areaType == AreaType.BRA;
                        break;
                    case Command.BTA:
                        deleteElement = areaType == AreaType.BTA;
                        break;
                    case Command.NTA:
                        deleteElement = areaType == AreaType.NTA;
                        break;
                    default:
                        break;
                }
                if (deleteElement)
                {
                    ACApplication.Document.Delete(area.Id);
                }
            }
        }

        /// <summary>
        /// Adds the view plan name match, so same-type areas belonging to other area plans on the
        /// level are left in place.
        /// </summary>
        public static void DeleteAreaElements(string levelName, string currentViewPlanName)
        {
            List<Area> areasInLevel = GetAllAreasInLevel(ACApplication.Document, levelName);
            foreach (Area area in areasInLevel)
            {
                AreaType areaType = GetAreaTypeFromElement(area);
                var viewPlanName = GetViewPlanNameFromElement(area);
                bool deleteElement = false;
                switch (ACHelper.CurrentCommand)
                {
                    case Command.BRA:
                        deleteElement = areaType == AreaType.BRA && viewPlanName == currentViewPlanName;
                        break;
                    case Command.BTA:
                        deleteElement = areaType == AreaType.BTA && viewPlanName == currentViewPlanName;
                        break;
                    case Command.NTA:
                        deleteElement = areaType == AreaType.NTA && viewPlanName == currentViewPlanName;
                        break;
                    default:
                        break;
                }
                if (deleteElement)
                {
                    ACApplication.Document.Delete(area.Id);
                }
            }
        }
        
        /// <summary>
        /// For each room whose level has exactly the plan level's elevation and whose Location is a
        /// LocationPoint, creates an area and an area tag in pViewPlan. It tags the area, copies
        /// its value into the room, then tags the plan with the type and the level with the
        /// SISAREA_EXIST marker. pTransaction must already be started. Example: 10 rooms, 2 of them
        /// on other levels and 1 without a location point, returns 7, with SCHAKT rooms counted.
        /// </summary>
        public static int CreateAreasOnRoomsInViewPlan(Level pAreaPlanLevel, ViewPlan pViewPlan,
            List<Room> pRoomsList, Transaction pTransaction)
        {
            int count = 0;
            double levelElevAreaPlan = pAreaPlanLevel.Elevation;
            if (ProgressDialogInfo != null && FrmProgressBar != null)
            {
                ProgressDialogInfo.ShowProgress(pRoomsList.Count, "Skapar area-objekt...");
                // The step's checkbox is coloured orange while this runs and is set checked and
                // light green at the end.
                FrmProgressBar.CheckBoxCreateAreasOnRooms.BackColor = System.Drawing.Color.Orange;
            }
            // Makes sure every room has the XML area parameters before any value is copied into
            // them.
            CreateAreaParametersToAllRooms(ACHelper.XmlParameters, pRoomsList);           
            string areaType = GetAreaTypeString(ACHelper.CurrentCommand);
            foreach (Room pRoom in pRoomsList)
            {
                var roomLevel = ACVersionHandler.GetLevel(pRoom);
                // Rooms on other levels, and rooms whose Location is not a LocationPoint, get no
                // area and are not counted.
                if (roomLevel.Elevation == levelElevAreaPlan)
                {
                    var loc = pRoom.Location;
                    var locPoint = loc as LocationPoint;
                    if (locPoint != null)
                    {
                        if (ProgressDialogInfo != null && FrmProgressBar != null)
                        {
                            ProgressDialogInfo.LblProgressInfo.Text = "Skapar area-objekt " + (count + 1) +
                                " av " + pRoomsList.Count;
                            ProgressDialogInfo.IncreaseProgress();
                            // Returning here skips the plan and level tags written after the loop.
                            // Areas committed earlier in the loop remain in the model.
                            if (IsCancelledOperation) { return count; }
                        }
                        // Rooms whose name starts with "SCHAKT" (case-sensitive) get no area under
                        // BRA and NTA; their room parameter is zeroed instead. Under BTA they are
                        // handled like any other room.
                        bool isSchaktRoom = (pRoom.Name.StartsWith("SCHAKT") &&
                            (ACHelper.CurrentCommand == Command.BRA || ACHelper.CurrentCommand == Command.NTA));
                        if (!isSchaktRoom)
                        {
                            XYZ point = locPoint.Point;
                            UV point2D = new UV(point.X, point.Y);
                            // Places the area at the room point's X and Y in the plan; Z is
                            // dropped.
                            Area newArea = ACApplication.Document.Create.NewArea(pViewPlan, point2D);
                            newArea.Name = pRoom.Name;
                            NameValueCollection newValues = new NameValueCollection();
                            newValues.Add(kAreaType, areaType);
                            newValues.Add(kViewPlan, pViewPlan.Name);
                            newValues.Add(kRoomId, pRoom.Id.ToString());

                            // These three tags let DeleteAreaElements and
                            // AssignAreaParamValuesToRooms find this area later by type, plan and
                            // source room.
                            StoreDataInElement(newArea, newValues);
                            AreaTag areaTag = ACApplication.Document.Create.NewAreaTag(pViewPlan, newArea, point2D);
                            areaTag.HasLeader = false;
                            // Commit followed by Start commits the new area and regenerates the
                            // document before its Area value is read and copied into the room just
                            // below. Each area created so far therefore stays committed, whatever
                            // happens later in the run.
                            pTransaction.Commit();
                            pTransaction.Start();
                            ACHelper.UpdateAreaParameterToRoomFromCurrentCommand(pRoom, newArea);
                        }
                        else
                        {
                            // For SCHAKT rooms, an existing value in the room's area parameter is
                            // reset to 0. A parameter that has no value is left empty.
                            string areaParameterName = ACHelper.GetParameterAreaNameForCommand(ACHelper.CurrentCommand);
                            var areaParameter = ACVersionHandler.GetParameterUsingName(pRoom, areaParameterName);
                            if (areaParameter != null)
                            {
                                if (areaParameter.HasValue)
                                {
                                    areaParameter.Set(0.0);
                                }
                            }
                        }
                        count++;
                    }
                }
            }
            // Tags the plan with the type even when no area was created.
            // IsValidActiveViewShowDialog reads this tag to stop a different command from using
            // the same plan.
            var namesValues = new NameValueCollection();
            namesValues.Add(kAreaType, areaType);
            StoreDataInElement(pViewPlan, namesValues);

            // Marks the plan's level as having areas.
            var levelNamesValues = new NameValueCollection();
            levelNamesValues.Add(kSISAreaExist, kSISAreaExistValue);
            StoreDataInElement(pAreaPlanLevel, levelNamesValues);
            if (ProgressDialogInfo != null && FrmProgressBar != null)
            {
                FrmProgressBar.CheckBoxCreateAreasOnRooms.Checked = true;
                FrmProgressBar.CheckBoxCreateAreasOnRooms.BackColor = System.Drawing.Color.LightGreen;
            }
            return count;
        }

        /// <summary>
        /// Queues each XML entry with Category "ROOMS" and a TitleType starting with "AREA" whose
        /// Title is not yet a parameter name, then hands the queue to ACSharedParametersManager.
        /// Existing names are read from the first room only, and that room stands for all of them.
        /// With an empty room list, every such entry is queued.
        /// </summary>
        public static void CreateAreaParametersToAllRooms(ACXmlParameters pXmlParameters,
            List<Room> pRoomsList)
        {
            List<ACParameterInfo> areaParamsToAdd = new List<ACParameterInfo>();
            List<string> existingParamsInRoom = new List<string>();
            Room pRoom = pRoomsList.FirstOrDefault();
            if (pRoom != null)
            {
                existingParamsInRoom = ACHelper.GetParametersList(pRoom);
            }
            foreach (ACXmlParameter xmlParam in pXmlParameters.XmlParametersList)
            {
                string cat = xmlParam.Category.ToUpper();
                string titleType = xmlParam.TitleType.ToUpper();
                if (cat == ACHelper.kCategoryUpperRooms && titleType.StartsWith("AREA"))
                {
                    ACParameterInfo parameterInfo = new ACParameterInfo();
                    parameterInfo.ParameterName = xmlParam.Title;
                    parameterInfo.ParameterType = GetParameterType(xmlParam);
                    parameterInfo.ParameterGroup = GetParameterGroup(xmlParam);
                    if (!existingParamsInRoom.Contains(parameterInfo.ParameterName))
                    {
                        areaParamsToAdd.Add(parameterInfo);
                    }
                }
            }

            ACSharedParametersManager manager = new ACSharedParametersManager(ACApplication.UIDocument);
            manager.AddParametersToAllRooms(areaParamsToAdd);
        }

        /// <summary>
        /// A Type of "Area", in any letter case, gives an Area parameter; every other value gives
        /// Text.
        /// </summary>
        private static ParameterType GetParameterType(ACXmlParameter pXmlParameter)
        {
            ParameterType parameterType = ParameterType.Text;
            if (pXmlParameter.Type.ToUpper() == "AREA")
            {
                parameterType = ParameterType.Area;
            }
            return parameterType;
        }

        /// <summary>
        /// The match ignores case and accepts spelling variants; for example, "Identity Data" and
        /// "IdentityData" both give PG_IDENTITY_DATA. Any unknown group falls back to PG_TEXT.
        /// </summary>
        private static BuiltInParameterGroup GetParameterGroup(ACXmlParameter pXmlParameter)
        {
            BuiltInParameterGroup paramGroup = BuiltInParameterGroup.PG_TEXT;
            string group = pXmlParameter.Group.ToUpper();
            if (group == "IDENTITY DATA" || group == "IDENTITYDATA")
            {
                paramGroup = BuiltInParameterGroup.PG_IDENTITY_DATA;
            }
            else if (group == "GRAPHICS")
            {
                paramGroup = BuiltInParameterGroup.PG_GRAPHICS;
            }
            else if (group == "IFC" || group == "IFC PARAMETERS" || group == "IFCPARAMETERS")
            {
                paramGroup = BuiltInParameterGroup.PG_IFC;
            }
            return paramGroup;
        }

        /// <summary>
        /// Returns null instead of throwing when the helper cannot build the line, so callers must
        /// check for null.
        /// </summary>
        public static Line CreateNewLine(XYZ pPoint1, XYZ pPoint2)
        {
            Line newBound = null;
            try
            {
                newBound = ACVersionHandler.GetCreateBoundLine(pPoint1, pPoint2);
            }
            catch 
            {
            }
            return newBound;
        }

        /// <summary>
        /// Builds a straight line between the curve's two end points, so an arc becomes its chord.
        /// Returns null on failure.
        /// </summary>
        public static Line CreateNewLine(Curve pCurve)
        {
            Line newBound = null;
            try
            {
                newBound = ACVersionHandler.GetCreateBoundLine(
                    ACVersionHandler.GetEndPoint(pCurve, index: 0),
                    ACVersionHandler.GetEndPoint(pCurve, index: 1));
            }
            catch 
            {
            }
            return newBound;
        }

        public static bool IsValidKeyCreateArea()
        {
            if (ACHelper.IsValidKey())
            {
                if (!ACHelper.IsValidActiveViewShowDialog())
                {
                    return true;
                }
            }
            if (ACHelper.IsCancelledOperation)
            {
                return false;
            }
            return true;
        }

        public static bool IsValidKey()
        {
            string SISArea = "";

            SISArea = "sisarea";

            if (SISArea == "")
            {
                ACHelper.ShowInformation("Du måste ha Internet-anslutning för att Area-appen ska fungera!");
                return false;
            }
            else if (SISArea != "sisarea")
            {
                ACHelper.ShowInformation("Testperioden är över. Kontaka Sven Exempel för mer info.");
                return false;
            }
            return true;
        }

        /// <summary>
        /// Allows the run only when the active view is an area plan whose stored type is missing,
        /// None, or the same as CurrentCommand. It then shows the progress form modally and returns
        /// true once the form closes. Example: a plan tagged AREA_TYPE_BRA while CurrentCommand is
        /// NTA shows a message naming "SIS Areor - BRA" and returns false.
        /// </summary>
        public static bool IsValidActiveViewShowDialog()
        {
            Autodesk.Revit.DB.View pView = ACApplication.Document.ActiveView;
            if (pView.ViewType != ViewType.AreaPlan)
            {
                ACHelper.ShowInformation("Markera en Area Plan och försök igen!");
                return false;
            }
            // Area plans are ViewPlan instances, so this cast succeeds after the view type check.
            ViewPlan pViewPlan = pView as ViewPlan;
            AreaType areaType = ACHelper.GetAreaTypeFromElement(pViewPlan);
            Command command = ACHelper.GetCommandFromAreaType(areaType);

            if (command != Command.None && command != ACHelper.CurrentCommand)
            {
                string currentCommandStr = ProjectName + " - " + 
                    (command == Command.BRA ? "BRA" : command == Command.BTA ? "BTA" : "NTA");
                ACHelper.ShowExclamation("'" + currentCommandStr + 
                    "' areas already existing in current plan. Please click 'Remove Areas & Boundary Lines' command first!");
                return false;
            }

            ACHelper.FrmProgressBar = new FrmProgressBar();
            ACHelper.FrmProgressBar.StartPosition = FormStartPosition.CenterScreen;
            // ShowDialog blocks until the form is closed.
            ACHelper.FrmProgressBar.ShowDialog();
            return true;
        }
        /// <summary>
        /// Returns null instead of throwing when the file is missing, unreadable or not valid for
        /// ACXmlParameters. Callers must check the result before assigning it to XmlParameters.
        /// </summary>
        public static ACXmlParameters DeserializeFromXml(string xmlPathFile)
        {
            ACXmlParameters deserializedParameters = null;
            try
            {
                using (FileStream fileStream = new FileStream(xmlPathFile, FileMode.Open, FileAccess.Read))
                {
                    XmlSerializer ser = new XmlSerializer(typeof(ACXmlParameters));
                    deserializedParameters = (ACXmlParameters)ser.Deserialize(fileStream);
                    fileStream.Close();
                }
            }
            catch
            { }
            return deserializedParameters;
        }

        /// <summary>
        /// Returns the names of all the element's parameters, sorted, with duplicates kept.
        /// </summary>
        public static List<string> GetParametersList(Element pElement)
        {
            List<string> parameterList = new List<string>();
            ParameterSet revitParameterSet = pElement.Parameters;
            foreach (Parameter p in revitParameterSet)
            {
                parameterList.Add(p.Definition.Name);
            }
            parameterList.Sort();
            return parameterList;
        }

        /// <summary>
        /// Runs parameter creation and value copying in one transaction, with ACFailureHandler
        /// attached before Start. On an exception it rolls back, shows the exception and returns
        /// false. Otherwise it returns true, even when Commit gives another status and no message
        /// appears. The success count shown is pRoomsList.Count.
        /// </summary>
        public static bool UpdateAreaValuesToRooms(List<Room> pRoomsList,
            List<Area> pAreasListExistingInModel, AreaType areaType, ViewPlan pAreaPlan)
        {
            using (Transaction transactionActiveDoc = new Transaction(ACApplication.Document,
                "UpdateAreaValuesToRooms"))
            {
                try
                {
                    ACFailureHandler.Add(transactionActiveDoc);
                    transactionActiveDoc.Start();

                    ACHelper.CreateAreaParametersToAllRooms(ACHelper.XmlParameters, 
                        pRoomsList);

                    ACHelper.AssignAreaParamValuesToRooms(pRoomsList,
                        pAreasListExistingInModel, areaType, pAreaPlan);

                    TransactionStatus status = transactionActiveDoc.Commit();
                    if (status == TransactionStatus.Committed)
                    {
                        ACHelper.ShowInformation(pRoomsList.Count.ToString() + 
                            " room(s) are updated successfully!");
                    }
                }
                catch (Exception exp)
                {
                    transactionActiveDoc.RollBack();
                    ACHelper.ShowExceptionInfo(exp);
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// First resolves the BRA, BTA and NTA parameter titles from the XML list by TitleType
        /// alone, without checking Category; a later entry overwrites an earlier one. Then, for
        /// each area in the plan's area scheme, it finds the area's room and copies the area value
        /// into the parameter for areaType. Untagged areas get tagged with the type, plan and room,
        /// and the plan is tagged if it has no type yet.
        /// </summary>
        public static void AssignAreaParamValuesToRooms(List<Room> pRoomsList,
            List<Area> pAreasListExistingInModel, AreaType areaType, ViewPlan pAreaPlan)
        {
            string areaParamName = "";
            string areaParamNameBTA = "";
            string areaParamNameNTA = "";
            string areaTypeValue = ACHelper.GetAreaTypeString(areaType);
            foreach (ACXmlParameter xmlParameter in ACHelper.XmlParameters.XmlParametersList)
            {
                var titleType = xmlParameter.TitleType.ToUpper();
                if (titleType == kTitleTypeUpperAreaBRA)
                {
                    areaParamName = xmlParameter.Title;
                }
                else if (titleType == kTitleTypeUpperAreaBTA)
                {
                    areaParamNameBTA = xmlParameter.Title;
                }
                else if (titleType == kTitleTypeUpperAreaNTA)
                {
                    areaParamNameNTA = xmlParameter.Title;
                }
            }
            foreach (Area pArea in pAreasListExistingInModel)
            {
                // if the area's scheme is the same as the area plan's scheme, then do {} else ignore Area
                if (pArea.AreaScheme.Name == pAreaPlan.AreaScheme.Name)
                {
                    string currentAreaType = GetStoredDataInElement(pArea, kAreaType);
                    string areaRoomId = GetStoredDataInElement(pArea, kRoomId);
                    Room pRoom = null;
                    // GetAreaTypeString never returns null, so this branch runs whenever the area
                    // has a stored room id. The point lookup below runs only for areas without
                    // one, such as a hand-drawn area, which gets the first room whose
                    // IsPointInRoom contains its location point.
                    if (areaTypeValue != null && areaRoomId != null)
                    {
                        // The stored id was written with ElementId.ToString, so comparing the text
                        // form matches the same room.
                        pRoom = pRoomsList.FirstOrDefault(r => r.Id.ToString() == areaRoomId);
                    }
                    else
                    {
                        var pLocationPoint = pArea.Location as LocationPoint;
                        if (pLocationPoint != null)
                        {
                            pRoom = pRoomsList
                                .FirstOrDefault(r => r.IsPointInRoom(pLocationPoint.Point));
                        }
                    }

                    // Areas with no matching room, or matched to a room without a Location, are
                    // skipped and not tagged.
                    if (pRoom == null || pRoom.Location == null)
                        continue;
                    if (areaType == AreaType.BRA)
                    {
                        UpdateAreaParameterToRoom(pRoom, pArea, areaParamName);
                    }
                    else if (areaType == AreaType.BTA)
                    {
                        UpdateAreaParameterToRoom(pRoom, pArea, areaParamNameBTA);
                    }
                    else if (areaType == AreaType.NTA)
                    {
                        UpdateAreaParameterToRoom(pRoom, pArea, areaParamNameNTA);
                    }

                    // Only areas with no stored type are tagged, so areas tagged by an earlier run
                    // keep their type, plan name and room id. AreaType.None gives "" and tags
                    // nothing.
                    if (currentAreaType == null && areaTypeValue != "")
                    {
                        var newValues = new NameValueCollection();
                        newValues.Add(kAreaType, areaTypeValue);
                        newValues.Add(kViewPlan, pAreaPlan.Name);
                        newValues.Add(kRoomId, pRoom.Id.ToString());

                        StoreDataInElement(pArea, newValues);
                    }
                }

                // Runs once per area. After the first write the plan has a type, so later
                // iterations skip it. With an empty area list, the plan is never tagged.
                var areaPlanAreaType = GetStoredDataInElement(pAreaPlan, kAreaType);
                if (areaPlanAreaType == null)
                {
                    var namesValues = new NameValueCollection();
                    namesValues.Add(kAreaType, areaTypeValue);
                    StoreDataInElement(pAreaPlan, namesValues);
                }
            }
        }
    }
}
