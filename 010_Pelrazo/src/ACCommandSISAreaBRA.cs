/*
 * Revit external command behind the BRA ribbon button. It stores the command data and marks BRA as
 * the current command in shared ACHelper and ACApplication state, then reports success or
 * cancellation based on ACHelper.IsValidKeyCreateArea.
 */
using Autodesk.Revit.UI;
using System;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Analysis;


namespace Pelrazo
{
    [Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    [Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)]
    public class ACCommandSISAreaBRA : IExternalCommand
    {
        public Result Execute(ExternalCommandData pExternalCommandData, ref String message, ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;
            // The command kind is set before the call below, so the shared helper state already
            // names BRA when that call runs; its boolean only decides which Result goes back to
            // Revit.
            ACHelper.CurrentCommand = Command.BRA;
            if (ACHelper.IsValidKeyCreateArea())
                return Result.Succeeded;
            else
                return Result.Cancelled;
        }
    }
}
