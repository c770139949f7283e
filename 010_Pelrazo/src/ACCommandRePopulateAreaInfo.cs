/*
 * Asks for confirmation, then rebuilds the areas of the active area plan inside one "Re populate
 * areas" transaction. It calls ACHelper.DeleteAreaElements with the plan's level and plan names,
 * then calls ACHelper.CreateAreasOnRoomsInViewPlan with every room found at that level's
 * elevation. Before creating anything it sets the shared ACHelper.CurrentCommand from the area
 * type already on the plan, and loads the parameter xml if none is loaded yet. Execute stores the
 * command data in ACApplication first, because the routine reads the document through
 * ACApplication.Document.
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
    public class ACCommandRePopulateAreaInfo : IExternalCommand
    {
        public Result Execute(ExternalCommandData pExternalCommandData, ref string message, Autodesk.Revit.DB.ElementSet pElements)
        {
            // Must come before the routine runs, because every document access below goes through
            // ACApplication.Document.
            ACApplication.ExternalCommandData = pExternalCommandData;
            try
            {
                RePopulateAreasInfoToRooms();
            }
            catch (System.Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }
            // Succeeded is returned even after an exception, a No answer or a wrong view, so Revit
            // never sees this command as cancelled.
            return Result.Succeeded;
        }

        /// <summary>
        /// Returns false when the user declines, the view is not an area plan or no area type is
        /// found, and true after the commit; Execute ignores the value.
        /// </summary>
        private bool RePopulateAreasInfoToRooms()
        {
            if (DialogResult.No == ACHelper.ShowQuestionWithYesNo("Are you sure to re-populate Area Info?"))
            {
                return false;
            }
            Autodesk.Revit.DB.View activeView = ACApplication.Document.ActiveView;
            if (activeView.ViewType != ViewType.AreaPlan)
            {
                ACHelper.ShowInformation("Markera en Area Plan och försök igen!");
                return false;
            }
            // GenLevel gives both the level name used for deletion and the elevation used to
            // collect rooms.
            ViewPlan areaPlan = activeView as ViewPlan;
            Level level = areaPlan.GenLevel;
            double levelElevation = level.Elevation;
            AreaType areaType = ACHelper.GetAreaTypeFromElement(areaPlan);
            if (areaType == AreaType.None)
            {
                ACHelper.ShowExclamation(ACHelper.ProjectName + " does not exist in curret plan to re-populate. Please place any SISArea first!");
                return false;
            }

            // Set before creation so code that reads the shared CurrentCommand works with the
            // command matching the plan's existing area type.
            ACHelper.CurrentCommand = ACHelper.GetCommandFromAreaType(areaType);
            // the parameter xml the area commands load, as FrmProgressBar does, when none is loaded yet
            ACHelper.Settings = ACSettings.Instance;
            // Only loads when nothing is loaded yet, so parameters already picked earlier in the
            // session are kept.
            if (ACHelper.XmlParameters == null) ACHelper.XmlParameters = ACHelper.DeserializeFromXml(ACHelper.Settings.PelrazoParametersXmlPathFile);
            using (Transaction transaction = new Transaction(ACApplication.Document, "Re populate areas"))
            {
                transaction.Start();
                //
                // delete exsiting Area elements
                //
                ACHelper.DeleteAreaElements(level.Name, areaPlan.Name);
                // Rooms are matched by level elevation, not by level id.
                List<Room> rooms = ACHelper.GetAllRoomsForLevelElevation(ACApplication.Document, levelElevation);
                ACHelper.CreateAreasOnRoomsInViewPlan(level, areaPlan, rooms, transaction);
                transaction.Commit();
            }
            ACHelper.ShowInformation("Re-populate of areas info. to rooms was successful!");

            return true;
        }
    }
}
