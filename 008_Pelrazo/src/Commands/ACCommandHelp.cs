/*
 * Opens the online help page once the command data is stored and the license check passes.
 */
namespace Pelrazo.Commands
{
    using System;
    using Pelrazo.Classes;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.UI;

    #region ACCommandHelp

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandHelp : Autodesk.Revit.UI.IExternalCommand
    {
        #region Execute

        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData pExternalCommandData, ref string message, Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;

            try
            {
                #region Issue TimeLimited expired version

                ACLicenseManager wACLicManager = new ACLicenseManager();

                if (!wACLicManager.IsValidApplicationLicense_ElseShowMessageShowSettings()) return Autodesk.Revit.UI.Result.Succeeded;

                #endregion Issue TimeLimited expired version
                
                // Process.Start hands the address to the shell, which opens it with the system's
                // default browser. If that fails, the exception is caught below.
                System.Diagnostics.Process.Start("http://help.example/revit_help");
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
                // An error ends the command as Cancelled, while a failed license check ends it as
                // Succeeded.
                return Autodesk.Revit.UI.Result.Cancelled;
            }

            return Autodesk.Revit.UI.Result.Succeeded;
        }

        #endregion Execute
    }

    #endregion ACCommandHelp
}
