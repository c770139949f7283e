/*
 * Opens the license settings form, but only when the current license is not valid. If the license
 * is already valid, the user gets an information message instead.
 */
namespace Pelrazo.Commands
{
    using System;
    using Pelrazo.Classes;
    using Pelrazo.Forms;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandLicenseSettings : Autodesk.Revit.UI.IExternalCommand
    {
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData pExternalCommandData
            , ref string message
            , Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;

            try
            {
                #region Issue TimeLimited expired version

                ACLicenseManager wACLicManager = new ACLicenseManager();

                // This check is inverted compared with the other commands. A valid license ends
                // here with Succeeded, and only an invalid one reaches the settings form.
                if (wACLicManager.IsValidApplicationLicense())
                {
                    ACHelper.ShowMessageInformation("Your license is already active");    
                    return Autodesk.Revit.UI.Result.Succeeded;
                }

                #endregion Issue TimeLimited expired version

                FrmLicenseSettings wFrmSettings = new FrmLicenseSettings();
                wFrmSettings.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
                // ShowDialog keeps the command open until the user closes the settings form.
                wFrmSettings.ShowDialog();
			}
			catch (Exception ex)
			{
 
                ACHelper.ShowExceptionInfo(ex);
                // Errors are shown, and the command ends as Cancelled.
                return Autodesk.Revit.UI.Result.Cancelled;
			}
			
            
            return Autodesk.Revit.UI.Result.Succeeded;
		}
    }
}
