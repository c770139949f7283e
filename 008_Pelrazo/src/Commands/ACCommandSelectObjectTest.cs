/*
 * Lets the user pick one element and reports whether it is a usable room. CheckSelectedRoom
 * prompts for a pick and casts the element to Room, and IsValidRoom decides which message to show.
 * This command runs with no license check.
 */
namespace Pelrazo.Commands
{
    using System;
    using System.Windows.Forms;
    using Pelrazo.Classes;
    using Pelrazo.Forms;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.DB.Architecture;
    using Autodesk.Revit.Exceptions;
    using Autodesk.Revit.UI.Selection;

    #region ACCommandSelectObjectTest

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandSelectObjectTest : Autodesk.Revit.UI.IExternalCommand
    {
        #region Execute

        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData pExternalCommandData
            , ref string message
            , Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;

            try
            {
                CheckSelectedRoom();
            }
            catch (Autodesk.Revit.Exceptions.OperationCanceledException)
            {
                // PickObject throws this when the user presses Escape, so cancelling the pick ends
                // quietly as Succeeded.
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }

            return Autodesk.Revit.UI.Result.Succeeded;
        }

        #endregion Execute

        private void CheckSelectedRoom()
        {
            Reference lReference = ACApplication.UIDocument.Selection.PickObject(ObjectType.Element, "Please select a room");
            // The as cast yields null for any non-Room element, which IsValidRoom then rejects.
            Room lRoom = ACApplication.Document.GetElement(lReference) as Room;
            ACHelper.ShowMessageInformation(IsValidRoom(lRoom) ? "The selected room is valid." : "The selected element is not a valid room.");
        }

        #region IsValidRoom

        public bool IsValidRoom(Room pRoom)
        {
            // A room passes only when it is placed, giving a non-null Location, and both Area and
            // Perimeter are above zero. A placed room with Area 0 fails.
            return (pRoom != null
                && pRoom.Location != null
                && pRoom.Area > 0
                && pRoom.Perimeter > 0);
        }

        #endregion IsValidRoom
    }

    #endregion ACCommandSelectObjectTest
}
