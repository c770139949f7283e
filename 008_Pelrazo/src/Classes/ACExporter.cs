/*
 * Builds a property, building, floors and rooms model from the active Revit document and passes it
 * to ACFi2XmlGenerator for output. Export stores the XML parameter set and the GUID-only flag on
 * the instance. GetPropertyInfo then calls GetStructuresInfo, which calls GetFloorsInfo, which
 * calls GetRoomsInfo once per selected level. Each stage reads its own parameter list from the
 * shared XmlParameters and routes each value into the GUID, Title or Code slot by the ending of
 * the parameter's TitleType. The Get methods read these fields directly, so Export must set them
 * before they run.
 */
#region Namespaces
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Galberix.Fi2express;
#endregion

namespace Pelrazo.Classes
{
    public class ACExporter
    {
        #region Data members
        /// <summary>
        /// Levels chosen for export. Each one that has a matching view plan becomes one floor, and
        /// an empty list gives a building with no floors.
        /// </summary>
        private List<Level> LevelsListSelected { get; set; }
        private ACXmlParameters XmlParameters { get; set; }
        /// <summary>
        /// Passed unchanged to GetParametersAndValuesForRooms for every level.
        /// </summary>
        private bool IsOnlyExportRoomWithGUID { get; set; }
        #endregion
        
        #region Constructor
        public ACExporter(List<Level> pLevelsListSelected)
        {
            LevelsListSelected = pLevelsListSelected;
        }
        #endregion
        
        #region Methods
        /// <summary>
        /// The fields are set first because the Get methods read them instead of taking arguments.
        /// A later call overwrites both.
        /// </summary>
        public void Export(ACXmlParameters pXmlParameters, bool isOnlyExportRoomWithGUID)
        {
            XmlParameters = pXmlParameters;
            IsOnlyExportRoomWithGUID = isOnlyExportRoomWithGUID;

            // The whole tree is built before the generator is created, so output starts only after
            // every level and room has been read.
            ACProperty property = GetPropertyInfo();
             
            ACFi2XmlGenerator xmlGenerator = new ACFi2XmlGenerator();
            xmlGenerator.Export(property, XmlParameters);
        } 

        private ACProperty GetPropertyInfo()
        {
            ACParametersManager paramManager = new ACParametersManager(ACApplication.UIDocument);
            List<ACXmlParameter> propertyParameters = ACHelper.GetPropertyParametersList(XmlParameters);
             
            var property = new ACProperty(); 

            // TitleType is upper-cased and matched with EndsWith, so the check ignores case. Only
            // the first matching branch runs, a later parameter mapped to the same slot replaces
            // an earlier one, and parameters matching no suffix are skipped.
            foreach (ACXmlParameter propParameter in propertyParameters)
            {
                var pParameterInfo = new ACParameterInfo();
                pParameterInfo.ParameterName = propParameter.Title;
                // Fills ParameterValue in place from the project information, looked up by the
                // parameter's Title.
                paramManager.UpdateParameterValueOfProjectInfoFromModel(pParameterInfo);
                
                var titleType = propParameter.TitleType.ToUpper();

                if (titleType.EndsWith(ACHelper.kTitleTypeGUIDUpper))
                {
                    property.GUID = pParameterInfo.ParameterValue;
                    // The GUID slot stores the constant type name, while the Title and Code slots
                    // store the parameter's own Title.
                    property.XmlParameterGUID = ACHelper.kTitleTypeGUIDUpper;
                }
                else if (titleType.EndsWith(ACHelper.kTitleTypeTitleUpper))
                {
                    property.Title = pParameterInfo.ParameterValue;
                    property.XmlParameterTitle = propParameter.Title;
                }
                else if (titleType.EndsWith(ACHelper.kTitleTypeIDorCodeUpper))
                {
                    property.Code = pParameterInfo.ParameterValue;
                    property.XmlParameterIDorCode = propParameter.Title;
                }
            }
            property.Structures = GetStructuresInfo();
            return property;
        }
       
        /// <summary>
        /// Reads building values from the same project information used for the property and
        /// returns a one-element list, so exactly one structure is produced.
        /// </summary>
        private List<ACStructure> GetStructuresInfo()
        {
            ACParametersManager paramManager = new ACParametersManager(ACApplication.UIDocument);
            List<ACXmlParameter> buildingParameters = ACHelper.GetBuildingParametersList(XmlParameters);

            var acBuilding = new ACStructure(); 
            foreach (ACXmlParameter propParameter in buildingParameters)
            {
                var pParameterInfo = new ACParameterInfo();
                pParameterInfo.ParameterName = propParameter.Title;
                paramManager.UpdateParameterValueOfProjectInfoFromModel(pParameterInfo);

                var titleType = propParameter.TitleType.ToUpper();

                if (titleType.EndsWith(ACHelper.kTitleTypeGUIDUpper))
                {
                    acBuilding.GUID = pParameterInfo.ParameterValue;
                    acBuilding.XmlParameterGUID = ACHelper.kTitleTypeGUIDUpper;
                }
                else if (titleType.EndsWith(ACHelper.kTitleTypeTitleUpper))
                {
                    acBuilding.Title = pParameterInfo.ParameterValue;
                    acBuilding.XmlParameterTitle = propParameter.Title;
                }
                else if (titleType.EndsWith(ACHelper.kTitleTypeIDorCodeUpper))
                {
                    acBuilding.Code = pParameterInfo.ParameterValue;
                    acBuilding.XmlParameterIDorCode = propParameter.Title;
                }
            }
            // Floors come from the selected levels, not from the building parameters.
            acBuilding.Floors = GetFloorsInfo();
             
            return new List<ACStructure>() { acBuilding };
        } 

        /// <summary>
        /// Levels with no associated view plan are skipped, so the list can be shorter than
        /// LevelsListSelected.
        /// </summary>
        private List<ACFloor> GetFloorsInfo()
        {
            List<ACFloor> floorsList = new List<ACFloor>();
            // Returns before any document query when no levels are selected.
            if (LevelsListSelected.Count <= 0) { return floorsList; }

            List<ACXmlParameter> floorParameters = ACHelper.GetFloorParametersList(XmlParameters);
            // All view plans are collected once and then searched for each level.
            List<ViewPlan> docViewPlans = ACHelper.GetAllViewPlans(ACApplication.Document);

            foreach (Level level in LevelsListSelected)
            {
                ViewPlan viewPlan = ACHelper.GetViewPlanFromLevelId(level.Id, docViewPlans);
                if (viewPlan == null) { continue;}

                // An Orientation value of 1 counts as project north, and any other integer does
                // not. The flag is stored on the floor and passed to the room reader.
                Parameter orientationParam = ACVersionHandler.GetParameterUsingName(viewPlan,"Orientation");
                int orientationValue = orientationParam.AsInteger();
                bool isProjectNorth = orientationValue == 1; 

                var floor = new ACFloor();
                floor.IdRevit = level.Id.ToString();
                floor.NameRevit = level.Name;
                floor.IsProjectNorth = isProjectNorth;

                foreach (ACXmlParameter floorParameter in floorParameters)
                {
                    string titleType = floorParameter.TitleType.ToUpper();
                    // Floor values come from the level's view plan, not from the level or the
                    // project information.
                    string floorParamValue = ACHelper.GetParameterValueString(viewPlan, floorParameter.Title);

                    if (titleType.EndsWith(ACHelper.kTitleTypeGUIDUpper))
                    {
                        floor.GUID = floorParamValue;
                        floor.XmlParameterGUID = ACHelper.kTitleTypeGUIDUpper;
                    }
                    else if (titleType.EndsWith(ACHelper.kTitleTypeTitleUpper))
                    {
                        floor.Title = floorParamValue;
                        floor.XmlParameterTitle = floorParameter.Title;
                    }
                    else if (titleType.EndsWith(ACHelper.kTitleTypeIDorCodeUpper))
                    {
                        floor.Code = floorParamValue;
                        floor.XmlParameterIDorCode = floorParameter.Title;
                    }
                }
                floor.Rooms = GetRoomsInfo(level, isProjectNorth);
                
                floorsList.Add(floor);
            }
            return floorsList;
        }

        /// <summary>
        /// Rooms are fetched by the level's elevation value, not by level id, and the same
        /// elevation is passed on to the parameter reader.
        /// </summary>
        private List<ACRoom> GetRoomsInfo(Level pLevel, bool isProjectNorth)
        {
            double roomElevation = pLevel.Elevation;

            ACParametersManager paramManager = new ACParametersManager(ACApplication.UIDocument);
            List<Room> roomsLevelElevationList = ACHelper.GetAllRoomsForLevelElevation(roomElevation);
            List<ACRoom> roomsInfoList = paramManager.GetParametersAndValuesForRooms(roomsLevelElevationList, roomElevation,
                                                                                    XmlParameters,
                                                                                    IsOnlyExportRoomWithGUID, isProjectNorth);
            return roomsInfoList;
        }
        #endregion
    }
}
