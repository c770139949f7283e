/*
 * Asks for confirmation, then clears area data from the active area plan's level in one
 * transaction. It deletes the model curves in the "<Area Boundary>" category on that level and
 * every area on that level. It then blanks the stored info on both the plan and its level. If an
 * exception escapes before the commit, the using block disposes the uncommitted transaction, which
 * rolls the work back in Revit. Every path, including a wrong view, a No answer or an exception,
 * returns Succeeded.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Pelrazo.Classes;

namespace Pelrazo
{
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandRemoveAreaBoundaryLines : IExternalCommand
    {
        public Result Execute(ExternalCommandData pExternalCommandData, ref string message, Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;
            // Set before the view check, so it stays set even when the command leaves early.
            ACHelper.CurrentCommand = Command.RemoveAreaBoundaryLines;

            try
            {
                Autodesk.Revit.DB.View activeView = ACApplication.Document.ActiveView;
                if (activeView.ViewType != ViewType.AreaPlan)
                {
                    ACHelper.ShowInformation("Markera en Area Plan och försök igen!");
                    return Result.Succeeded; 
                }
                else
                {
                    if (DialogResult.No ==
                        ACHelper.ShowQuestionWithYesNo("Är du säker på att ta bort området linjer i detta område planen?"))
                    {
                        return Result.Succeeded;
                    }

                    // Clears the shared cancel flag that FrmProgressBar's cancel button sets, so a
                    // cancel left over from an earlier run does not carry over.
                    ACHelper.IsCancelledOperation = false;
                    ViewPlan areaPlan = activeView as ViewPlan;
                    Level level = areaPlan.GenLevel;
                    using (Transaction transaction = new Transaction(ACApplication.Document, "SISArea"))
                    {
                        transaction.Start();
                        //
                        // remove boundary lines
                        //
                        DeleteModelCurveElementsAndAreas(level.Name, areaPlan);
                        //
                        // empty stored SISArea info inside AreaPlan, level
                        //
                        ACHelper.EmptyAreaPlanStoredInfoToBlank(areaPlan);
                        // The stored info is blanked in the same transaction as the deletions, so
                        // both are kept or both are lost together.
                        ACHelper.EmptyLevelOrFloorStoredInfoToBlank(level);
                        //
                        // end of emptying stored SISArea info
                        //

                        transaction.Commit();
                    }
                }
            }
            catch (System.Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }

            return Result.Succeeded;
        }

        /// <summary>
        /// Scans the whole document twice. Curves are matched by category name and by the name of
        /// the level ACVersionHandler.GetLevel returns for them. Areas come from
        /// ACHelper.GetAllAreasInLevel by level name.
        /// </summary>
        private void DeleteModelCurveElementsAndAreas(string levelName, ViewPlan pAreaPlan)
        {
            // DELETE MODEL CURVE lines by checking Category is "Area Boundary" and Work Plane is level name
            List<CurveElement> curveElements = ACHelper.GetAllModelCurveElements(ACApplication.Document);
            Level pLevel;
            foreach (CurveElement curveElem in curveElements)
            {
                pLevel = ACVersionHandler.GetLevel(curveElem);
                // Levels are compared by name, so curves on any level with the same name as the
                // plan's level are also deleted.
                if (curveElem.Category.Name == "<Area Boundary>" && pLevel.Name == levelName)
                {
                    // Deleting while looping is allowed because the loop walks a list built
                    // beforehand, not the live document.
                    ACApplication.Document.Delete(curveElem.Id);
                }
            }
            // DELETE existing Area objects in the level
            List<Area> areas = ACHelper.GetAllAreasInLevel(ACApplication.Document, levelName);
            foreach (Area pArea in areas)
            {
                ACApplication.Document.Delete(pArea.Id);
            }
        }
    }
}
