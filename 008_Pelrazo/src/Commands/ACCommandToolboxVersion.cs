/*
 * Shows ACHelper.Version in an information message. There is no license check, so it works even
 * when the license is invalid.
 */
namespace Pelrazo.Commands
{
    using System;
    using Pelrazo.Classes;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.Exceptions;

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandToolboxVersion : Autodesk.Revit.UI.IExternalCommand
    {
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData pExternalCommandData
            , ref string message
            , Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;

            try
            {
                DisplayToolboxVersion();

            }
            catch (Autodesk.Revit.Exceptions.OperationCanceledException)
            {
                // A Revit cancellation ends quietly as Succeeded, the same result as the other
                // outcomes.
                return Autodesk.Revit.UI.Result.Succeeded;
            }
            catch (Exception ex)
            {
                // Any other error while showing the message is reported, and the command still
                // returns Succeeded.
                ACHelper.ShowExceptionInfo(ex);
            }

            return Autodesk.Revit.UI.Result.Succeeded;
        }

        private void DisplayToolboxVersion()
        {
            // The version is appended unchanged after the fixed label text.
            ACHelper.ShowMessageInformation("Pelrazo Toolbox Version: " + ACHelper.Version);
        }
    }
}
