/*
 * Turns XML parameter definitions into ACParameterInfo records (name, Revit parameter type,
 * parameter group) and sorts them into one list per category. Each list is handed to
 * ACSharedParametersManager, which adds the parameters to the matching elements of the active
 * document. For rooms, project information and floor plans, names already present on the project
 * info, the first room or the first level are left out. Walls, windows, doors, casework, plumbing
 * fixtures and electrical equipment get no such check. CreateRoomsParameters is a rooms-only
 * variant that does not apply the area-standard filter.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Pelrazo.Classes
{
    public class ACParametersCreator
    {
        public ACParametersCreator()
        {
        }


        /// <summary>
        /// Passes the definitions held by the container to the list overload.
        /// </summary>
        public void CreateParameters(ACXmlParameters pXmlParameters, bool isCreateAreaStandardParameter)
        {
            this.CreateParameters(pXmlParameters.XmlParametersList, isCreateAreaStandardParameter);
        }

        public void CreateParameters(List<ACXmlParameter> pXmlParametersList, bool isCreateAreaStandardParameter)
        {
            List<ACParameterInfo> parametersInfoListRooms = new List<ACParameterInfo>();
            List<ACParameterInfo> parametersInfoListWalls = new List<ACParameterInfo>();
            List<ACParameterInfo> parametersInfoListWindows = new List<ACParameterInfo>();
            List<ACParameterInfo> parametersInfoListDoors = new List<ACParameterInfo>();
            List<ACParameterInfo> parametersInfoListCaseworks = new List<ACParameterInfo>();
            List<ACParameterInfo> parametersInfoListPlumbingFixtures = new List<ACParameterInfo>();
            List<ACParameterInfo> parametersInfoListElectricalEquipments = new List<ACParameterInfo>();
            List<ACParameterInfo> parametersInfoListProjectInfo = new List<ACParameterInfo>();
            List<ACParameterInfo> parametersInfoListFloorPlans = new List<ACParameterInfo>();

            // These start empty, so when no room, level or project info exists, nothing is
            // filtered out for that category.
            List<String> existingParametersListProjectInfo = new List<string>();
            List<String> existingParametersListFloorPlans = new List<string>();
            List<String> existingParametersListRooms = new List<string>();

            ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
            // Existing names are read from the first level and the first room only. A parameter
            // found on them counts as present for the whole category.
            Level level = ((IEnumerable<Level>)ACHelper.GetAllLevels()).FirstOrDefault<Level>();
            Room room = ((IEnumerable<Room>)ACHelper.GetAllRooms()).FirstOrDefault<Room>();

            if (projectInfo != null)
            {
                existingParametersListProjectInfo = ACHelper.GetParametersList(projectInfo);
            }

            if (level != null)
            {
               existingParametersListFloorPlans = ACHelper.GetParametersList(level);
            } 


            if (room != null)
            {
                existingParametersListRooms = ACHelper.GetParametersList(room);
            }

            foreach(ACXmlParameter p in pXmlParametersList)
            {
                // Definitions whose upper-cased TitleType equals the area-standard constant are
                // dropped unless the caller asks for them. Every other definition goes on to the
                // category sort.
                if( p.TitleType.ToUpper() == ACHelper.kTitleTypeUpperAREASTANDARD && !isCreateAreaStandardParameter )
                {
                    continue;
                }

                ACParameterInfo parameterInfo = new ACParameterInfo();
                parameterInfo.ParameterName = p.Title;
                // Type and Group text are mapped to Revit values by the helpers below;
                // unrecognised text falls back to Text and PG_TEXT.
                parameterInfo.ParameterType = this.GetParameterType(p);
                parameterInfo.ParameterGroup = this.GetParameterGroup(p);
                
                

                // Category matching is case-insensitive because both sides are upper-cased. A
                // definition whose category matches none of the constants is dropped without
                // notice.
                string categoryUpper = p.Category.ToUpper();
                if (categoryUpper == ACHelper.kCategoryUpperRooms)
                {
                    if (!existingParametersListRooms.Contains(parameterInfo.ParameterName))
                    {
                        parametersInfoListRooms.Add(parameterInfo);
                    }
                }
                else if (categoryUpper == ACHelper.kCategoryUpperWalls)
                {
                    // No existing-name check applies here, so every wall definition is passed to
                    // the manager.
                    parametersInfoListWalls.Add(parameterInfo);
                }
                else if (categoryUpper == ACHelper.kCategoryUpperWindows)
                {
                    parametersInfoListWindows.Add(parameterInfo);
                }
                else if (categoryUpper == ACHelper.kCategoryUpperDoors)
                {
                    parametersInfoListDoors.Add(parameterInfo);
                }
                else if (categoryUpper == ACHelper.kCategoryUpperCaseworks)
                {
                    parametersInfoListCaseworks.Add(parameterInfo);
                }
                else if (categoryUpper == ACHelper.kCategoryUpperPlumbingFixtures)
                {
                    parametersInfoListPlumbingFixtures.Add(parameterInfo);
                }
                else if (categoryUpper == ACHelper.kCategoryUpperElectricalEquipments)
                {
                    parametersInfoListElectricalEquipments.Add(parameterInfo);
                }
                else if (categoryUpper == ACHelper.kCategoryUpperProjectInformation)
                {
                    if (!existingParametersListProjectInfo.Contains(parameterInfo.ParameterName))
                    {
                        parametersInfoListProjectInfo.Add(parameterInfo);
                    }
                }
                else if( categoryUpper == ACHelper.kCategoryUpperFloorPlans )
                {
                    if( !existingParametersListFloorPlans.Contains(parameterInfo.ParameterName) )
                    {
                        parametersInfoListFloorPlans.Add(parameterInfo);
                    }
                }

            }

            // All nine lists are passed, including empty ones, to a manager built on the current
            // UIDocument.
            ACSharedParametersManager sharedParametersManager = new ACSharedParametersManager(ACApplication.UIDocument);
            sharedParametersManager.AddParametersToAllRooms(parametersInfoListRooms);
            sharedParametersManager.AddParametersToAllWalls(parametersInfoListWalls);
            sharedParametersManager.AddParametersToAllWindows(parametersInfoListWindows);
            sharedParametersManager.AddParametersToAllDoors(parametersInfoListDoors);
            sharedParametersManager.AddParametersToAllCaseworks(parametersInfoListCaseworks);
            sharedParametersManager.AddParametersToAllPlumbingFixtures(parametersInfoListPlumbingFixtures);
            sharedParametersManager.AddParametersToAllElectricalEquipments(parametersInfoListElectricalEquipments);
            sharedParametersManager.AddParametersToProjectInformation(parametersInfoListProjectInfo);
            sharedParametersManager.AddParametersToAllFloorPlans(parametersInfoListFloorPlans);

        }


        /// <summary>
        /// Uses the same room filtering as CreateParameters, but ignores TitleType, so
        /// area-standard definitions are included. Definitions of other categories are ignored.
        /// </summary>
        public void CreateRoomsParameters(List<ACXmlParameter> pXmlParametersList)
        {
            List<ACParameterInfo> parametersInfoListRooms = new List<ACParameterInfo>();
            List<String> existingParametersListRooms = new List<string>();
            Room room = ((IEnumerable<Room>)ACHelper.GetAllRooms()).FirstOrDefault<Room>();
            if (room != null)
            {
                existingParametersListRooms = ACHelper.GetParametersList(room);
            }

            foreach (ACXmlParameter p in pXmlParametersList)
            {

                ACParameterInfo parameterInfo = new ACParameterInfo();
                parameterInfo.ParameterName = p.Title;
                parameterInfo.ParameterType = this.GetParameterType(p);
                parameterInfo.ParameterGroup = this.GetParameterGroup(p);

                string categoryUpper = p.Category.ToUpper();
                if (categoryUpper == ACHelper.kCategoryUpperRooms)
                {
                    if (!existingParametersListRooms.Contains(parameterInfo.ParameterName))
                    {
                        parametersInfoListRooms.Add(parameterInfo);
                    }
                }

            }

            ACSharedParametersManager sharedParametersManager = new ACSharedParametersManager(ACApplication.UIDocument);
            sharedParametersManager.AddParametersToAllRooms(parametersInfoListRooms);

        }

        /// <summary>
        /// The match is case-insensitive: "length" gives Length, and an unlisted value such as
        /// "Currency" or "" stays Text.
        /// </summary>
        private ParameterType GetParameterType(ACXmlParameter pXmlParameter)
        {
            ParameterType parameterType = ParameterType.Text;

            if( pXmlParameter.Type.ToUpper() == "AREA" )
            {
                parameterType = ParameterType.Area;
            }
            else if( pXmlParameter.Type.ToUpper() == "NUMBER" )
            {
                parameterType = ParameterType.Number;
            }
            else if( pXmlParameter.Type.ToUpper() == "LENGTH" )
            {
                parameterType = ParameterType.Length;
            }
            else if( pXmlParameter.Type.ToUpper() == "INTEGER" )
            {
                parameterType = ParameterType.Integer;
            }

            return parameterType;
        }

        /// <summary>
        /// Several spellings are accepted for some groups; for example, "Identity Data" and
        /// "identitydata" both give PG_IDENTITY_DATA. "DIMENSIONS" maps to PG_GEOMETRY, and
        /// anything unlisted stays PG_TEXT.
        /// </summary>
        private BuiltInParameterGroup GetParameterGroup(ACXmlParameter pXmlParameter)
        {
            BuiltInParameterGroup parameterGroup = BuiltInParameterGroup.PG_TEXT;

            string group = pXmlParameter.Group.ToUpper();

            if( group == "IDENTITY DATA" || group == "IDENTITYDATA" )
            {
                parameterGroup = BuiltInParameterGroup.PG_IDENTITY_DATA;
            }
            else if( group == "GRAPHICS" )
            {
                parameterGroup = BuiltInParameterGroup.PG_GRAPHICS;
            }
            else if( group == "DIMENSIONS" )
            {
                parameterGroup = BuiltInParameterGroup.PG_GEOMETRY;
            }
            else if( group == "IFC" || group == "IFC PARAMETERS" || group == "IFCPARAMETERS" )
            {
                parameterGroup = BuiltInParameterGroup.PG_IFC;
            }
            else if( group == "DATA" )
            {
                parameterGroup = BuiltInParameterGroup.PG_DATA;
            }

            return parameterGroup;
        }

    }
}
