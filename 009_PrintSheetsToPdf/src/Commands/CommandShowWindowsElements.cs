/*
 * Lets the user drag a rectangle in the active view and temporarily hides everything else there.
 * Elements picked by the rectangle are kept. Every other element of the view that CanBeHidden
 * allows is collected and hidden with HideElementsTemporary in one transaction. The effect lasts
 * only as a temporary view mode, which CommandResetFilter turns off.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using PrintSheetsToPdf.Classes;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;


namespace PrintSheetsToPdf.Commands
{
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.NoCommandData)]
    public class CommandShowWindowsElements : IExternalCommand
    {
        public Result Execute(ExternalCommandData pExternalCommandData, ref string message, ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;
            Document pDocument = ACApplication.Document;

            // Clears the current selection before the pick.
            ACApplication.UIDocument.Selection.Elements.Clear();
            Autodesk.Revit.UI.Selection.Selection pSelection = ACApplication.UIDocument.Selection;
            // Cancelling the rectangle pick throws out of Execute before any transaction starts.
            IList<Element> selectedElements = pSelection.PickElementsByRectangle("Select window area to filter:");
            // Picked elements are compared by integer id, so each view element is matched by the
            // same number.
            List<int> pSelectedElementIds = selectedElements.Select(e => e.Id.IntegerValue).ToList();

            FilteredElementCollector collector = new FilteredElementCollector(pDocument, pDocument.ActiveView.Id);
            List<Element> pCurrentViewElements = collector.Where(e => e != null).ToList();
            Collection<ElementId> pCollection;
            using (Transaction pTransaction = new Transaction(pDocument))
            {
                //** start transaction **//
                pTransaction.Start("Hide Elements");
                pCollection = new Collection<ElementId>();
                foreach (var pCurrentViewElement in pCurrentViewElements)
                {
                    // Picked elements are skipped, so they stay visible.
                    if (pSelectedElementIds.Contains(pCurrentViewElement.Id.IntegerValue))
                    {
                        continue;
                    }

                    // Elements that cannot be hidden in this view are left out, because passing
                    // them to HideElementsTemporary could fail.
                    if (pCurrentViewElement.CanBeHidden(pDocument.ActiveView))
                    {
                        pCollection.Add(pCurrentViewElement.Id);
                    }
                }

                // Hiding runs only when something was collected; the transaction is committed
                // either way.
                if (pCollection.Count > 0)
                {
                    pDocument.ActiveView.HideElementsTemporary(pCollection);
                    //** regenerate document **//
                    pDocument.Regenerate();
                }
                pTransaction.Commit();
            }
            return Result.Succeeded;
        }
    }
}
