/*
 * Once ACHelper.IsValidKey passes, checks that the active view is an area plan. It then collects
 * the rooms and the areas at the elevation of the plan's level and hands both lists and the plan
 * to FrmUpdateAreaValuesToRooms, shown modally. No transaction is opened here. A failed key
 * returns Cancelled, and an exception is shown and reported as Succeeded.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Pelrazo.Classes;
using Pelrazo.Forms;

namespace Pelrazo
{
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandUpdateAreaValuesToRooms : IExternalCommand
    {
        public Result Execute(ExternalCommandData pExternalCommandData, ref string message, Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;
            ACHelper.CurrentCommand = Command.UpdateAreaValuesToRooms;

            try
            {
                bool isValidKey = ACHelper.IsValidKey();
                if (isValidKey)
                {
                    UpdateAreaValuesToRooms();
                }
                // Early returns inside UpdateAreaValuesToRooms still yield Succeeded, since only
                // the key result decides the outcome.
                return isValidKey ? Result.Succeeded : Result.Cancelled;
            }
            catch (System.Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }
            return Result.Succeeded;
        }

        private void UpdateAreaValuesToRooms()
        {
            Autodesk.Revit.DB.View activeView = ACApplication.Document.ActiveView;
            if (activeView.ViewType != ViewType.AreaPlan)
            {
                ACHelper.ShowInformation("Markera en Area Plan och försök igen!");
                return;
            }
            ViewPlan activeAreaPlan = activeView as ViewPlan;
            Level levelName = activeAreaPlan.GenLevel;
            double levelElevation = levelName.Elevation;
            List<Room> rooms = ACHelper.GetAllRoomsForLevelElevation(ACApplication.Document, levelElevation);
            // An empty room list stops the command before areas are even collected.
            if(rooms.Count <= 0)
            {
                ACHelper.ShowExclamation("Rooms does not exist to update!");
                return;
            }            
            // Areas are also matched by elevation, so both lists describe the same level.
            List<Area> areas = ACHelper.GetAllAreasForLevelElevation(levelElevation);
            if (areas.Count <= 0)
            {
                ACHelper.ShowExclamation("Area objects does not exist!");
                return;
            }
            FrmUpdateAreaValuesToRooms form = new FrmUpdateAreaValuesToRooms(rooms, areas, activeAreaPlan);
            form.StartPosition = FormStartPosition.CenterScreen;
            // ShowDialog blocks until the form closes, so the command finishes only after the user
            // is done with it.
            form.ShowDialog();
        }
    }
}
