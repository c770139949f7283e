/*
 * Undoes temporary isolation in the active view and makes every element in that view shown. It
 * first turns off the temporary hide/isolate mode, such as the one CommandShowWindowsElements
 * applies. It then collects the view's elements and passes them to ShowElements inside a
 * transaction.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using PrintSheetsToPdf.Classes;
using System.Collections.ObjectModel;
using System.Linq;


namespace PrintSheetsToPdf.Commands
{
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.NoCommandData)]
    public class CommandResetFilter : IExternalCommand
    {
        public Result Execute(ExternalCommandData pExternalCommandData, ref string message, ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;
            Document pDocument = ACApplication.Document;
            // This must come before the collector; otherwise the view-scoped collector would see
            // only the elements left visible by the temporary mode.
            pDocument.ActiveView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryHideIsolate);

            FilteredElementCollector collector = new FilteredElementCollector(pDocument, pDocument.ActiveView.Id);
            var pElementIds = collector.Where(e => e != null).Select(e => e.Id).ToList();

            Collection<ElementId> pCollection = new Collection<ElementId>(pElementIds);
            // When the view has no elements, the transaction is skipped entirely.
            if (pCollection.Count > 0)
            {
                using (Transaction pTransaction = new Transaction(pDocument))
                {
                    //** start transaction **//
                    pTransaction.Start("Show Elements");
                    // ShowElements brings the given elements into view in the UI; the regeneration
                    // that follows refreshes the model before the commit.
                    ACApplication.UIDocument.ShowElements(pCollection);
                    //** regenerate document **//
                    pDocument.Regenerate();
                    pTransaction.Commit();
                }
            }
            return Result.Succeeded;
        }
    }
}
