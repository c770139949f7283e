/*
 * Applies spreadsheet rows to rooms, walls, windows, doors and floor plans. Each row carries a key
 * (its where-parameter) plus the parameters to write. For each category, the rows whose key
 * category matches are collected. Every element of that category is then looked up by its key
 * parameter's value, and the parameters of the first row with an equal key value are written.
 * ParametersUpdatedCount is reset on each UpdateParameters call and counts the writes that
 * succeeded.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using System;
using System.Collections.Generic;
using System.Linq;

/*
    This class will update the revit parameters with the ACRowsParametersToUpdate where a important part is the "WHEREParameterToUpdate" 
*/
namespace Pelrazo.Classes
{
    public class ACParametersUpdaterRowWise
    {
        /// <summary>
        /// Counts only Text and Area parameters that were set without an exception.
        /// </summary>
        public long ParametersUpdatedCount { get; set; }

        public ACParametersUpdaterRowWise()
        {
             
        }

        public void UpdateParameters(ACRowsParametersToUpdate pRowsParametersToUpdate )
        {
            this.ParametersUpdatedCount = 0;

            // Only these five categories are processed; rows whose key category is anything else
            // are never applied.
            List<ACRowParametersToUpdate> parameterToUpdateForRooms = this.GetParametersOf(ACHelper.kCategoryUpperRooms, pRowsParametersToUpdate);
            List<ACRowParametersToUpdate> parameterToUpdateForWalls = this.GetParametersOf(ACHelper.kCategoryUpperWalls, pRowsParametersToUpdate);
            List<ACRowParametersToUpdate> parameterToUpdateForWindows = this.GetParametersOf(ACHelper.kCategoryUpperWindows, pRowsParametersToUpdate);
            List<ACRowParametersToUpdate> parameterToUpdateForDoors = this.GetParametersOf(ACHelper.kCategoryUpperDoors, pRowsParametersToUpdate);
            List<ACRowParametersToUpdate> parameterToUpdateForFloorPlans = this.GetParametersOf(ACHelper.kCategoryUpperFloorPlans, pRowsParametersToUpdate);

            this.UpdateParametersOfRooms(parameterToUpdateForRooms);
            this.UpdateParametersOfWalls( parameterToUpdateForWalls );
            this.UpdateParametersOfWindows( parameterToUpdateForWindows );
            this.UpdateParametersOfDoors( parameterToUpdateForDoors );
            this.UpdateParametersOfFloorPlans(parameterToUpdateForFloorPlans);
        }

        private void UpdateParametersOfRooms( List<ACRowParametersToUpdate> pRowsParametersToUpdate )
        {
            List<Element> elementsList = ACHelper.GetAllRoomsAsElements( ACApplication.Document );
            this.UpdateParameters(elementsList, pRowsParametersToUpdate);
        }

        private void UpdateParametersOfWalls(List<ACRowParametersToUpdate> pRowsParametersToUpdate)
        {
            List<Element> elementsList = ACHelper.GetAllWallsAsElements(ACApplication.Document);
            this.UpdateParameters(elementsList, pRowsParametersToUpdate);
        }

        private void UpdateParametersOfWindows(List<ACRowParametersToUpdate> pRowsParametersToUpdate)
        {
            List<Element> elementsList = ACHelper.GetAllWindowsAsElements(ACApplication.Document);
            this.UpdateParameters(elementsList, pRowsParametersToUpdate);
        }

        private void UpdateParametersOfDoors(List<ACRowParametersToUpdate> pRowsParametersToUpdate)
        {
            List<Element> elementsList = ACHelper.GetAllDoorsAsElements(ACApplication.Document);
            this.UpdateParameters(elementsList, pRowsParametersToUpdate);
        }

        private void UpdateParametersOfFloorPlans(List<ACRowParametersToUpdate> pRowsParametersToUpdate)
        {
            List<Element> elementsList = ACHelper.GetAllViewPlansOrFloorPlansAsElements(ACApplication.Document);
            this.UpdateParameters(elementsList, pRowsParametersToUpdate);
        }

        private void UpdateParameters( List< Element> pElementsList , List<ACRowParametersToUpdate> pRowsParametersToUpdate )
        {
            // The key title comes from the first row alone, and every row of this category is
            // compared against the element's value for that title.
            ACRowParametersToUpdate rp = pRowsParametersToUpdate.FirstOrDefault();
            if( rp == null )
            {
                return;
            }

            String whereParameterTitle = rp.WhereParameterToUpdate.Title;

            foreach ( Element element in pElementsList )
            {
                // An element lacking the key parameter yields "", which then matches only rows
                // whose key value is ""; a null value from AsString skips the element.
                string parameterValue = this.GetParameterValue(element, whereParameterTitle);
                if( parameterValue == null )
                {
                    continue;
                }
                foreach( ACRowParametersToUpdate rowFromExcel in pRowsParametersToUpdate )
                {
                    // The comparison is exact and case-sensitive. The break means the first
                    // matching row wins; for example, two rows both keyed "R101" apply only the
                    // first to room R101.
                    if (rowFromExcel.WhereParameterToUpdate.Value == parameterValue)
                    {
                        // The row itself is enumerated to get the parameters it writes.
                        foreach( ACParameterToUpdate pToUpdate in rowFromExcel)
                        {
                            this.UpdateParameter(element, pToUpdate);
                        }
                        break;
                    }
                }
                
            }
            
        }

        private void UpdateParameter(Element pElement, ACParameterToUpdate pParameterToUpdate)
        {
            Parameter parameter = ACVersionHandler.GetParameterUsingName(pElement, pParameterToUpdate.Title);

            try
            {
                if (parameter != null)
                {
                    // read-only parameters are skipped so that no error is raised
                    if (!parameter.IsReadOnly)
                    {
                        // Only Text and Area parameters are written; parameters of any other type,
                        // such as Number or Length, are skipped without counting.
                        if (parameter.Definition.ParameterType == ParameterType.Text)
                        {
                            parameter.Set(pParameterToUpdate.Value);
                            this.ParametersUpdatedCount ++;
                        }
                        else if (parameter.Definition.ParameterType == ParameterType.Area)
                        {
                            double valueAsSquareMeter = ACExtensions.SquareMeterToSquareFoot(Convert.ToDouble(pParameterToUpdate.Value));
                            parameter.Set(valueAsSquareMeter);
                            this.ParametersUpdatedCount ++;
                        }
                    }
                }
               
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns "" when the parameter is missing, unlike a null from AsString, which the caller
        /// treats differently.
        /// </summary>
        private string GetParameterValue(Element pElement, String parameterName)
        {
            Parameter parameter = ACVersionHandler.GetParameterUsingName(pElement, parameterName);
            if (parameter != null)
            {
                return parameter.AsString();
            }
            return "";
        }

        /// <summary>
        /// Rows are grouped by their key parameter's category, upper-cased to match the upper-case
        /// constant.
        /// </summary>
        private List<ACRowParametersToUpdate> GetParametersOf(String categoryUpper,  ACRowsParametersToUpdate pRowsParametersToUpdate )
        {
            return pRowsParametersToUpdate.Where(rp => rp.WhereParameterToUpdate.Category.ToUpper() == categoryUpper).ToList<ACRowParametersToUpdate>();
        }
        
    }
}
