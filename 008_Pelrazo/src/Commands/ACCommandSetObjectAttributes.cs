/*
 * Opens FrmSetObjectAttributes for the rooms in the current Revit selection. After the license
 * check, SetObjectAttributes reads the selected element ids, keeps only those that are Room
 * elements, and passes that list to the form. Each empty case, either no selection or a selection
 * without rooms, stops with its own message before any form is shown.
 */
namespace Pelrazo.Commands
{
    using System;
    using System.Collections.Generic;
    using Pelrazo.Classes;
    using Pelrazo.Forms;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.Exceptions;
    using Autodesk.Revit.UI.Selection;
    using System.Windows.Forms;
    using Autodesk.Revit.DB.Architecture;

    #region ACCommandSetObjectAttributes

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandSetObjectAttributes : Autodesk.Revit.UI.IExternalCommand
    {
        #region Execute

        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData pExternalCommandData
            , ref string message
            , Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;

            try
            {
                #region Issue TimeLimited expired version

                ACLicenseManager wACLicManager = new ACLicenseManager();

                if (!wACLicManager.IsValidApplicationLicense_ElseShowMessageShowSettings()) return Autodesk.Revit.UI.Result.Succeeded;

                #endregion Issue TimeLimited expired version

                SetObjectAttributes();
            }
            catch (Autodesk.Revit.Exceptions.OperationCanceledException)
            {
                // A cancellation thrown by Revit during the command is treated as a normal end
                // rather than an error.
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
            }

            return Autodesk.Revit.UI.Result.Succeeded;
        }

        #endregion Execute

        private void SetObjectAttributes()
        {
            Selection vSelection = ACApplication.UIDocument.Selection;

            if (vSelection == null)
            {
                return;
            }

            // Works on whatever was selected before the command started; it never prompts for a
            // pick.
            ICollection<ElementId> selectedIds = vSelection.GetElementIds();

            if (selectedIds.Count <=0)
            {
                ACHelper.ShowMessageInformation("Please select rooms first to set attributes!");
                return;
            }

            List<Room> wRooms = new List<Room>();

            foreach (ElementId vId in selectedIds)
            {
                Element vElement = ACApplication.Document.GetElement(vId);
                // Non-room elements are dropped silently. For example, selecting two rooms and a
                // door passes two rooms to the form.
                if (vElement is Room)
                {
                    wRooms.Add(vElement as Room);
                }
            }            

            // Reached when the selection held only non-room elements.
            if (wRooms.Count <1)
            {
                ACHelper.ShowMessageInformation("No room(s) selected!");
                return;
            }

            // The form receives the filtered list, so it never sees the non-room elements.
            FrmSetObjectAttributes wFrmSetObjectAttributes = new FrmSetObjectAttributes(wRooms);
            wFrmSetObjectAttributes.StartPosition=FormStartPosition.CenterParent;
            wFrmSetObjectAttributes.ShowDialog();

        }
    }

    #endregion ACCommandSetObjectAttributes
}
