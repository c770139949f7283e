/*
 * Writes values into element parameters found by title through
 * ACVersionHandler.GetParameterUsingName; elements that lack the parameter are skipped.
 * UpdateParameters writes string values from room-category entries into the rooms it is given. The
 * GUID methods put newly generated GUID strings into the named parameters of project information,
 * floor plans, rooms, walls, windows and doors. The isUpdateElseOverride flag decides whether only
 * empty values are filled or every value is replaced. Because these calls modify the document,
 * Revit requires them to run inside an open transaction.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Pelrazo.Classes
{
    public class ACParametersUpdater
    {
        public ACParametersUpdater()
        {
        }

        /// <summary>
        /// Entries are filtered to the rooms category once, and that subset is applied to every
        /// room in the list; entries for other categories are ignored.
        /// </summary>
        public void UpdateParameters( List<ACParameterToUpdate> pParametersToUpdateList, List<Room> pRoomsList )
        {
            List<ACParameterToUpdate> parameterToUpdateForRooms = this.GetParametersOf( ACHelper.kCategoryUpperRooms, pParametersToUpdateList );

            foreach( Room room in pRoomsList )
            {
                this.UpdateParameters( parameterToUpdateForRooms, room );
            }

        }

        private void UpdateParameters(List<ACParameterToUpdate> pParametersToUpdateList, Element pElement)
        {
            foreach(ACParameterToUpdate p in pParametersToUpdateList )
            {
                this.UpdateParameterValue(pElement, p);
            }
        }

        /// <summary>
        /// The value is written as a string whatever the parameter's type; nothing is caught here,
        /// so an exception from Set reaches the caller.
        /// </summary>
        private void UpdateParameterValue( Element pElement, ACParameterToUpdate pParameterToUpdate )
        {
            Parameter parameter = ACVersionHandler.GetParameterUsingName(  pElement, pParameterToUpdate.Title );
            if( parameter != null )
            {
                parameter.Set(pParameterToUpdate.Value);
            }
        }

        /// <summary>
        /// Returns "" when the element has no such parameter; otherwise it returns whatever
        /// AsString gives.
        /// </summary>
        private string GetParameterValue( Element pElement, String parameterName)
        {
            Parameter parameter = ACVersionHandler.GetParameterUsingName(pElement, parameterName);
            if (parameter != null)
            {
                return parameter.AsString();
            }
            return "";
        }

        /// <summary>
        /// Only the entry's category is upper-cased, so categoryUpper must already be upper case,
        /// as the ACHelper constants are passed in.
        /// </summary>
        private List<ACParameterToUpdate> GetParametersOf( String categoryUpper,   List<ACParameterToUpdate> pParametersToUpdateList )
        {
            return pParametersToUpdateList.Where(p => p.Category.ToUpper() == categoryUpper).ToList<ACParameterToUpdate>();
        }


        
        /// <summary>
        /// isCreateGUIDs true fills only empty GUID parameters; false replaces every found one with
        /// a new GUID. Property and building both write to ProjectInformation, each through its own
        /// XML parameter. Each flag acts only when the matching XML definition exists.
        /// </summary>
        public void UpdateOrOverrideGUIDvalues(ACXmlParameters pXmlParametersList, bool isCreateGUIDs, bool isRequiredForProperty, bool isRequiredForBuilding, bool isRequiredForFloors, bool isRequiredForRooms)
        {
            bool isUpdateElseOverride = isCreateGUIDs;

            if (isRequiredForProperty)
            {
                ACXmlParameter xp = ACHelper.GetPropertyGUIDParameter(pXmlParametersList);
                if (xp != null)
                {
                    ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
                    this.UpdateParameterGUIDValue(projectInfo, xp, isUpdateElseOverride);
                }
            }
            if (isRequiredForBuilding)
            {
                ACXmlParameter xp = ACHelper.GetBuildingGUIDParameter(pXmlParametersList);
                if (xp != null)
                {
                    ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
                    this.UpdateParameterGUIDValue(projectInfo, xp, isUpdateElseOverride);
                }
            }
            if ( isRequiredForFloors )
            {
                ACXmlParameter xp = ACHelper.GetGUIDParameterSingle(ACHelper.kCategoryUpperFloorPlans, pXmlParametersList);
                if( xp != null )
                {
                    List<Element> elementList = ACHelper.GetAllViewPlansOrFloorPlansAsElements( ACApplication.Document );
                    this.UpdateParameterGUIDValuesToElements(elementList, xp, isUpdateElseOverride);
                }
            }

            if (isRequiredForRooms)
            {
                ACXmlParameter xp = ACHelper.GetGUIDParameterSingle(ACHelper.kCategoryUpperRooms, pXmlParametersList);
                if (xp != null)
                {
                    List<Element> elementList = ACHelper.GetAllRoomsAsElements(ACApplication.Document);
                    this.UpdateParameterGUIDValuesToElements(elementList, xp, isUpdateElseOverride);
                }
            }
        }
        
        /// <summary>
        /// Runs in fill-only mode for every category. Project information may carry several GUID
        /// definitions, and each is filled in turn.
        /// </summary>
        public void UpdateParameterGUIDvaluesIfDoesNotExist(ACXmlParameters pXmlParametersList )
        {
            ACXmlParameter xpRoom = ACHelper.GetGUIDParameterSingle(ACHelper.kCategoryUpperRooms, pXmlParametersList);
            ACXmlParameter xpWall = ACHelper.GetGUIDParameterSingle(ACHelper.kCategoryUpperWalls, pXmlParametersList);
            ACXmlParameter xpWindow = ACHelper.GetGUIDParameterSingle(ACHelper.kCategoryUpperWindows, pXmlParametersList);
            ACXmlParameter xpDoor = ACHelper.GetGUIDParameterSingle(ACHelper.kCategoryUpperDoors, pXmlParametersList);
            ACXmlParameter xpFloorPlan = ACHelper.GetGUIDParameterSingle(ACHelper.kCategoryUpperFloorPlans, pXmlParametersList);
            List<ACXmlParameter> xpProjectInfoList = ACHelper.GetGUIDParametersMultiple(ACHelper.kCategoryUpperProjectInformation, pXmlParametersList);

            if (xpRoom != null )
            {
                List<Element> elementList = ACHelper.GetAllRoomsAsElements(ACApplication.Document);
                this.UpdateParameterGUIDValuesToElements(elementList, xpRoom, true);
            } 

            if( xpWall != null)
            {
                List<Element> elementList = ACHelper.GetAllWallsAsElements(ACApplication.Document);
                this.UpdateParameterGUIDValuesToElements(elementList, xpWall, true);
            }

            if (xpWindow != null)
            {
                List<Element> elementList = ACHelper.GetAllWindowsAsElements(ACApplication.Document);
                this.UpdateParameterGUIDValuesToElements(elementList, xpWindow, true);
            }

            if (xpDoor != null)
            {
                List<Element> elementList = ACHelper.GetAllDoorsAsElements(ACApplication.Document);
                this.UpdateParameterGUIDValuesToElements(elementList, xpDoor, true);
            }

            if (xpFloorPlan != null )
            {
                List<Element> elementList = ACHelper.GetAllViewPlansOrFloorPlansAsElements(ACApplication.Document);
                this.UpdateParameterGUIDValuesToElements(elementList, xpFloorPlan, true);
            }



            if (xpProjectInfoList.Count > 0 )
            {
                ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
                foreach( ACXmlParameter xp in xpProjectInfoList )
                {
                    this.UpdateParameterGUIDValue(projectInfo, xp, true);
                }
                
            }

        }

        /// <summary>
        /// The same XML definition is applied element by element; a failure on one element is
        /// reported and the loop continues.
        /// </summary>
        private void UpdateParameterGUIDValuesToElements(List<Element> pElementsList, ACXmlParameter pXmlParameter, bool isUpdateElseOverride)
        {
            foreach (Element e in pElementsList )
            {
                this.UpdateParameterGUIDValue(e, pXmlParameter, isUpdateElseOverride);
            }
        }


        /// <summary>
        /// The lookup may return null; the next method skips that case.
        /// </summary>
        private void UpdateParameterGUIDValue( Element pElement, ACXmlParameter pXmlParameter, bool isUpdateElseOverride )
        {
            Parameter parameter = ACVersionHandler.GetParameterUsingName(pElement, pXmlParameter.Title);
            this.UpdateParameterGUIDValueIfDoesNotExist( parameter, isUpdateElseOverride );
        }


        /// <summary>
        /// Example in update mode: a value of "" or null gets a new GUID, while an existing "abc"
        /// is kept. In override mode, "abc" is replaced as well. Read-only parameters are left
        /// untouched in both modes.
        /// </summary>
        private void UpdateParameterGUIDValueIfDoesNotExist(Parameter pParameter, bool isUpdateElseOverride)
        {
            try
            {
                if (pParameter != null && !pParameter.IsReadOnly)
                {
                    if ( isUpdateElseOverride )
                    {
                        string s = pParameter.AsString();
                        if (s == null || s == "")
                        {
                            pParameter.Set(Guid.NewGuid().ToString());
                        }
                    }
                    else
                    {
                        pParameter.Set(Guid.NewGuid().ToString());
                    }
                }
            }
            catch( Exception ex )
            {
                // The parameter is non-null here because every call that can throw runs after the
                // null check. The user is told which parameter failed, and the caller goes on with
                // the next element.
                ACHelper.ShowMessageInformation("Getting error while updating parameter '" + pParameter.Definition.Name + "'\n\nPlease remove this parameter from 'Project Parameters' and 'Shared Parameters'\n\nTechnical Info:\n" + ex.Message);
            }
            
        }
    }
}
